' Stand-in for the host's data source (SQL Server). It runs the plug-in's T-SQL on PostgreSQL
' through Npgsql after one translation step (TSqlTranslator).
Imports System.Data.Common
Imports Npgsql

Namespace TORTERIO.XMLStructure
    Public Class TORTERIODataSource
        Private ReadOnly m_ConnectionString As String
        Private m_Connection As NpgsqlConnection
        Private m_Held As Boolean

        Public Sub New(connectionString As String)
            m_ConnectionString = connectionString
        End Sub

        Public ReadOnly Property Connection As DbConnection
            Get
                If m_Connection Is Nothing Then m_Connection = New NpgsqlConnection(m_ConnectionString)
                Return m_Connection
            End Get
        End Property

        ''' <summary>Opens the connection and keeps it open until CloseConnection; without it each
        ''' command opens the connection and closes it again.</summary>
        Public Function OpenConnection() As Boolean
            If Connection.State <> ConnectionState.Open Then Connection.Open()
            m_Held = True
            Return True
        End Function

        Public Sub CloseConnection()
            m_Held = False
            If m_Connection IsNot Nothing Then m_Connection.Close()
        End Sub

        Public Function GetNewParameter(name As String, value As Object) As DbParameter
            Return New NpgsqlParameter(name.TrimStart("@"c), If(value, DBNull.Value))
        End Function

        Public Function RunQuery(sql As String, ParamArray params As DbParameter()) As DataTable
            ' Fill, not Load: the plug-in writes into the tables, so no read-only columns or keys
            Return Run(sql, params, Function(cmd)
                                        Dim dt As New DataTable
                                        Using da As New NpgsqlDataAdapter(CType(cmd, NpgsqlCommand))
                                            da.Fill(dt)
                                        End Using
                                        Return dt
                                    End Function)
        End Function

        Public Function GetFirstRow(sql As String) As DataRow
            Dim dt As DataTable = RunQuery(sql)
            Return If(dt.Rows.Count > 0, dt.Rows(0), Nothing)
        End Function

        Public Function GetValue(sql As String, ParamArray params As DbParameter()) As Object
            Return Run(sql, params, Function(cmd) cmd.ExecuteScalar())
        End Function

        Public Function ExcecuteNonQuery(sql As String, ParamArray params As DbParameter()) As Integer
            Return Run(sql, params, Function(cmd) cmd.ExecuteNonQuery())
        End Function

        Private Function Run(Of T)(sql As String, params As DbParameter(), work As Func(Of DbCommand, T)) As T
            If Connection.State <> ConnectionState.Open Then Connection.Open()
            Try
                Using cmd As DbCommand = Connection.CreateCommand()
                    cmd.CommandText = TSqlTranslator.Translate(sql)
                    If params IsNot Nothing Then cmd.Parameters.AddRange(params)
                    Return work(cmd)
                End Using
            Finally
                If Not m_Held Then m_Connection.Close()
            End Try
        End Function
    End Class
End Namespace
