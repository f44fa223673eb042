' Stand-in for the host's data source (SQL Server). It runs the plug-in's T-SQL on PostgreSQL
' through Npgsql after one translation step (TSqlTranslator).
Imports System.Data.Common
Imports Npgsql

Namespace TORTERIO.XMLStructure
    Public Class TORTERIODataSource
        Private ReadOnly m_ConnectionString As String
        Private m_Connection As NpgsqlConnection

        Public Sub New(connectionString As String)
            m_ConnectionString = connectionString
        End Sub

        Public ReadOnly Property Connection As DbConnection
            Get
                If m_Connection Is Nothing Then m_Connection = New NpgsqlConnection(m_ConnectionString)
                Return m_Connection
            End Get
        End Property

        Public Function OpenConnection() As Boolean
            If Connection.State <> ConnectionState.Open Then Connection.Open()
            Return True
        End Function

        Public Sub CloseConnection()
            If m_Connection IsNot Nothing Then m_Connection.Close()
        End Sub

        Public Function GetNewParameter(name As String, value As Object) As DbParameter
            Return New NpgsqlParameter(name.TrimStart("@"c), If(value, DBNull.Value))
        End Function

        Public Function RunQuery(sql As String, ParamArray params As DbParameter()) As DataTable
            Dim dt As New DataTable
            ' Fill, not Load: the plug-in writes into the tables, so no read-only columns or keys
            Using cmd As DbCommand = NewCommand(sql, params), da As New NpgsqlDataAdapter(CType(cmd, NpgsqlCommand))
                da.Fill(dt)
            End Using
            Return dt
        End Function

        Public Function GetFirstRow(sql As String) As DataRow
            Dim dt As DataTable = RunQuery(sql)
            Return If(dt.Rows.Count > 0, dt.Rows(0), Nothing)
        End Function

        Public Function GetValue(sql As String, ParamArray params As DbParameter()) As Object
            Using cmd As DbCommand = NewCommand(sql, params)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function ExcecuteNonQuery(sql As String, ParamArray params As DbParameter()) As Integer
            Using cmd As DbCommand = NewCommand(sql, params)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Private Function NewCommand(sql As String, params As DbParameter()) As DbCommand
            OpenConnection()
            Dim cmd As DbCommand = Connection.CreateCommand()
            cmd.CommandText = TSqlTranslator.Translate(sql)
            If params IsNot Nothing Then cmd.Parameters.AddRange(params)
            Return cmd
        End Function
    End Class
End Namespace
