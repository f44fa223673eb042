' Stand-in for sqlcmd: runs a SQL Server dialect file, batch by batch (GO lines), through
' TORTERIODataSource, so that its translation applies. Usage: SqlRunner.exe connectionString file
Imports System.Text.RegularExpressions
Imports TORTERIO.XMLStructure

Module SqlRunner
    Function Main(args As String()) As Integer
        Dim ds As New TORTERIODataSource(args(0))
        For Each batch As String In Regex.Split(IO.File.ReadAllText(args(1)), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            If batch.Trim() <> "" Then ds.ExcecuteNonQuery(batch)
        Next
        ds.CloseConnection()
        Return 0
    End Function
End Module
