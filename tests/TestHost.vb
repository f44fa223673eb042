' Test helpers: a fresh template folder and settings, the host window with the plug-in loaded,
' and a timer that answers message boxes and drives modal dialogs so that no run hangs.
Imports System.Reflection
Imports TORTERIO.XMLStructure

Public Class TestHost : Implements IDisposable
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "garlaren-test-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Answers for the next message boxes (default: Yes where asked, else OK).</summary>
    Public ReadOnly Answers As New Queue(Of DialogResult)
    ''' <summary>Actions for the next modal forms other than message boxes, in order. Each runs from the
    ''' form's own message loop, so that message boxes and dialogs it opens are answered too; a failure
    ''' is kept (Messages, Check) and closes the form.</summary>
    Public ReadOnly Dialogs As New Queue(Of Action(Of Form))
    Private ReadOnly m_Timer As New Timer With {.Interval = 50}
    Private ReadOnly m_Seen As New HashSet(Of Form)
    Private m_Window As Host.HostWindow
    Private m_Err As Exception

    Public Sub New(Optional settings As Dictionary(Of String, String) = Nothing)
        Directory.CreateDirectory(Path.Combine(Root, "Seriesprint"))
        Dim file As String = Path.Combine(Root, "host.settings.xml")
        Dim x = XDocument.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "host.settings.xml"))
        Dim values As New Dictionary(Of String, String) From {{"AppDataPath", Root}, {"AppDataTemplatePath", Root}}
        If settings IsNot Nothing Then
            For Each kv In settings
                values(kv.Key) = kv.Value
            Next
        End If
        For Each kv In values
            x.Root.Elements("add").Where(Function(e) e.@key = kv.Key).Remove()
            x.Root.Add(<add key=<%= kv.Key %> value=<%= kv.Value %>/>)
        Next
        x.Save(file)
        Environment.SetEnvironmentVariable("TORTERIO_SETTINGS", file)
        TORTERIO.HostSettings.Reload()
        AddHandler m_Timer.Tick, AddressOf Tick
        m_Timer.Start()
    End Sub

    Public ReadOnly Property TemplateFolder As String
        Get
            Return Path.Combine(Root, "Seriesprint")
        End Get
    End Property

    Public Function DataSource() As TORTERIODataSource
        Return XMLProject.ActiveProject.GetDataSource("RKVView")
    End Function

    ''' <summary>Opens the host window, which loads the plug-in, and returns the plug-in.</summary>
    Public Function Open() As TSMain
        m_Window = New Host.HostWindow
        m_Window.Show()
        Application.DoEvents()
        Return CType(m_Window.PlugIn, TSMain)
    End Function

    Public ReadOnly Property Window As Host.HostWindow
        Get
            Return m_Window
        End Get
    End Property

    Private Sub Tick(sender As Object, e As EventArgs)
        m_Seen.RemoveWhere(Function(f) Not f.Visible) ' a form shown again (e.g. a reused dialog) is new
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If m_Seen.Contains(f) OrElse Not f.Visible Then Continue For
            If f.GetType.Name = "MessageBoxForm" Then
                m_Seen.Add(f)
                Dim t = f.GetType
                Messages.Add(CStr(t.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Dim buttons = CType(t.GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), MessageBoxButtons)
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(),
                    If(buttons = MessageBoxButtons.YesNo OrElse buttons = MessageBoxButtons.YesNoCancel, DialogResult.Yes, DialogResult.OK))
            ElseIf f.Modal AndAlso Dialogs.Count > 0 Then
                m_Seen.Add(f)
                Dim act As Action(Of Form) = Dialogs.Dequeue()
                f.BeginInvoke(New MethodInvoker(Sub() RunDialog(f, act)))
            End If
        Next
    End Sub

    Private Sub RunDialog(f As Form, act As Action(Of Form))
        Try
            act(f)
        Catch ex As Exception
            Messages.Add(ex.ToString)
            If m_Err Is Nothing Then m_Err = ex
            f.Close()
        End Try
    End Sub

    ''' <summary>Throws the first failure of a dialog action.</summary>
    Public Sub Check()
        If m_Err IsNot Nothing Then Throw New Exception("in a dialog: " & m_Err.Message, m_Err)
    End Sub

    ''' <summary>Raises a control's Click as a click does (also for hidden buttons and picture boxes).</summary>
    Public Shared Sub Click(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks a cell's content (link, button, image) as the grid does.</summary>
    Public Shared Sub CellClick(g As DataGridView, column As Integer, row As Integer)
        GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New DataGridViewCellEventArgs(column, row)})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Stop()
        ' also the plug-in's own windows (print dialog, room selection), so no later test finds them
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        Try
            Directory.Delete(Root, True)
        Catch
        End Try
    End Sub
End Class
