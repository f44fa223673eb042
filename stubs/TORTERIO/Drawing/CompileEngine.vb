' Stand-in for the host's script engine (DynamicCompileAndRun.CompileEngine): compiles the functions with Roslyn (Microsoft.CodeAnalysis.VisualBasic) into a class whose fields are the UserObjects.
Imports System.Reflection
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic

Namespace TORTERIO.DynamicCompileAndRun
    Public Enum LanguageType
        VBScript
    End Enum

    Public Class CompileEngine
        Private ReadOnly m_Source As String
        Private m_Instance As Object

        Public ReadOnly Property UserObjects As New Dictionary(Of String, Object)

        Public Sub New(source As String, lang As LanguageType, s As String, b1 As Boolean, b2 As Boolean)
            m_Source = source
        End Sub

        ' Compiled when first run, so that UserObjects added after construction become fields.
        Public Function RunInstance(name As String, args As Object()) As Object
            If m_Instance Is Nothing Then m_Instance = Activator.CreateInstance(Compile())
            Dim t = m_Instance.GetType()
            For Each kv In UserObjects
                t.GetField(kv.Key).SetValue(m_Instance, kv.Value)
            Next
            Dim m = t.GetMethod(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase Or BindingFlags.DeclaredOnly)
            Return If(m Is Nothing, Nothing, m.Invoke(m_Instance, args))
        End Function

        Private Function Compile() As Type
            Dim code As New System.Text.StringBuilder("Imports System" & vbLf & "Imports System.Collections.Generic" & vbLf & "Imports System.Data" & vbLf & "Imports System.Drawing" & vbLf & "Imports System.Linq" & vbLf & "Imports Microsoft.VisualBasic" & vbLf & "Public Class Script" & vbLf)
            Dim asms As New List(Of Assembly) From {GetType(Object).Assembly, GetType(Uri).Assembly, GetType(Enumerable).Assembly, GetType(DataTable).Assembly, GetType(Image).Assembly, GetType(Constants).Assembly}
            asms.AddRange(AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) a.GetName().Name = "GarlaRen"))
            For Each kv In UserObjects
                Dim t = If(kv.Value Is Nothing, GetType(Object), kv.Value.GetType())
                code.AppendLine("Public " & kv.Key & " As " & If(t.IsPublic AndAlso Not t.IsGenericType, "Global." & t.FullName, "Object"))
                asms.Add(t.Assembly)
            Next
            code.AppendLine(m_Source).AppendLine("End Class")
            Dim comp = VisualBasicCompilation.Create("Script" & Guid.NewGuid().ToString("N"), {VisualBasicSyntaxTree.ParseText(code.ToString())},
                asms.Where(Function(a) Not a.IsDynamic AndAlso a.Location <> "").Distinct().Select(Function(a) MetadataReference.CreateFromFile(a.Location)),
                New VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary, optionStrict:=OptionStrict.Off))
            Using ms As New IO.MemoryStream
                Dim res = comp.Emit(ms)
                If Not res.Success Then Throw New InvalidOperationException(String.Join(vbLf, res.Diagnostics.Where(Function(d) d.Severity = DiagnosticSeverity.Error)))
                Return Assembly.Load(ms.ToArray()).GetType("Script")
            End Using
        End Function
    End Class
End Namespace
