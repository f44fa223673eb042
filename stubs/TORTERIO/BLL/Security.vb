' Stand-in for the host's sign-in and rights service (DRARALIO). Everything comes from the host
' settings, read at each call (HostSettings.Set takes effect at once):
'   User.ID (default 1), User.Name (default: the OS user)
'   Right.<providedName>.Read / .Write (True/False, default True), Right.<providedName>.GroupLevel (default 100)
'   Right.<providedName>.<id>.Read / .Write: for an id and everything below it (a property id
'   LLLLLL also covers its objects LLLLLL-OOO and floors LLLLLL-OOO-FFF).
Namespace TORTERIO.BLL.DRARALIO
    Public Class DRARALIOSecurityPolicy
        Public Property AllowRead As Boolean
        Public Property AllowWrite As Boolean
        Public Property GroupLevel As Integer
    End Class

    Public Class DRARALIOUser
        Public Property ID As Integer
        Public Property Name As String
    End Class

    Public Class DRARALIOSecurityProvider
        Public Shared ReadOnly Property CurrentUser As DRARALIOUser
            Get
                Return New DRARALIOUser With {.ID = CInt(HostSettings.Get("User.ID", "1")), .Name = HostSettings.Get("User.Name", Environment.UserName)}
            End Get
        End Property

        Private Shared Function Allowed(key As String) As Boolean
            Return CBool(HostSettings.Get(key, "True"))
        End Function

        Public Shared Function GetInheritedSecPolicy(providedName As String) As DRARALIOSecurityPolicy
            Dim k As String = "Right." & providedName & "."
            Return New DRARALIOSecurityPolicy With {.AllowRead = Allowed(k & "Read"), .AllowWrite = Allowed(k & "Write"),
                .GroupLevel = CInt(HostSettings.Get(k & "GroupLevel", "100"))}
        End Function

        ''' <summary>The policy of the provided name, restricted by the rights on each id and on the
        ''' property (6) and object (10) ids above it; the most restrictive over all ids.</summary>
        Public Shared Function GetInheritedSecPolicyProjectDependend(providedName As String, ParamArray ids As String()) As DRARALIOSecurityPolicy
            Dim p As DRARALIOSecurityPolicy = GetInheritedSecPolicy(providedName)
            For Each id As String In If(ids, {})
                If id Is Nothing Then Continue For
                For Each part As String In {Left(id, 6), Left(id, 10), id}.Distinct()
                    Dim k As String = "Right." & providedName & "." & part & "."
                    p.AllowRead = p.AllowRead And Allowed(k & "Read")
                    p.AllowWrite = p.AllowWrite And Allowed(k & "Write")
                Next
            Next
            Return p
        End Function
    End Class
End Namespace
