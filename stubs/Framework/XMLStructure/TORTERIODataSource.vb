' Stand-in for the host's data source (TORTERIO.XMLStructure.TORTERIODataSource): it hands the SQL,
' after SqlDialect.Translate, to PostgreSQL through Npgsql. The connection comes from the settings.
Imports System.Configuration
Imports System.Data.Common
Imports Npgsql

Namespace TORTERIO.XMLStructure
    Public Class TORTERIODataSource
        Private ReadOnly m_ConnectionString As String
        Private m_Transaction As NpgsqlTransaction

        Public Property Name As String

        Public Sub New(ByVal name As String)
            Me.Name = name
            Dim builder As New NpgsqlConnectionStringBuilder()
            builder.Host = Setting("DbHost", "localhost")
            builder.Port = CInt(Setting("DbPort", "5432"))
            builder.Username = Setting("DbUser", "garlaren")
            builder.Password = Setting("DbPassword", "garlaren")
            builder.Database = Setting("DbName", "garlaren")
            m_ConnectionString = builder.ConnectionString
        End Sub

        Private Shared Function Setting(ByVal key As String, ByVal defaultValue As String) As String
            Dim value As String = Environment.GetEnvironmentVariable("GARLAREN_" & key.ToUpperInvariant())
            If String.IsNullOrEmpty(value) Then value = ConfigurationManager.AppSettings(key)
            Return If(String.IsNullOrEmpty(value), defaultValue, value)
        End Function

        ' Outside a transaction each statement takes a pooled connection of its own.
        Private Function CreateCommand(ByVal sql As String, ByVal parameters As IEnumerable(Of DbParameter)) As NpgsqlCommand
            Dim connection As NpgsqlConnection
            If m_Transaction IsNot Nothing Then
                connection = m_Transaction.Connection
            Else
                connection = New NpgsqlConnection(m_ConnectionString)
                connection.Open()
            End If
            Dim cmd As New NpgsqlCommand(SqlDialect.Translate(sql), connection, m_Transaction)
            If parameters IsNot Nothing Then
                For Each p As DbParameter In parameters
                    cmd.Parameters.Add(p)
                Next
            End If
            Return cmd
        End Function

        Private Sub Release(ByVal cmd As NpgsqlCommand)
            cmd.Parameters.Clear()
            If m_Transaction Is Nothing Then cmd.Connection.Dispose()
            cmd.Dispose()
        End Sub

        ''' <summary>Runs a statement and returns its rows (an empty table for statements without rows).</summary>
        Public Function RunQuery(ByVal sql As String, Optional ByVal parameters As DbParameter() = Nothing) As DataTable
            Dim dt As New DataTable()
            Dim cmd As NpgsqlCommand = CreateCommand(sql, parameters)
            Try
                Using reader As NpgsqlDataReader = cmd.ExecuteReader()
                    Do
                        If reader.FieldCount > 0 Then
                            dt = New DataTable()
                            dt.Load(reader)
                            If reader.IsClosed Then Exit Do
                        ElseIf Not reader.NextResult() Then
                            Exit Do
                        End If
                    Loop
                End Using
            Finally
                Release(cmd)
            End Try
            Return dt
        End Function

        Public Function ExcecuteNonQuery(ByVal sql As String, Optional ByVal parameters As DbParameter() = Nothing) As Integer
            Dim cmd As NpgsqlCommand = CreateCommand(sql, parameters)
            Try
                Return cmd.ExecuteNonQuery()
            Finally
                Release(cmd)
            End Try
        End Function

        ''' <summary>Calls a set-returning function with the parameters in the order given.</summary>
        Public Function ExcecuteProcedureQuery(ByVal procedureName As String, ByVal parameters As DbParameter()) As DataTable
            Dim names As New List(Of String)
            If parameters IsNot Nothing Then
                For Each p As DbParameter In parameters
                    names.Add(p.ParameterName)
                Next
            End If
            Return RunQuery("select * from " & procedureName & "(" & String.Join(", ", names) & ")", parameters)
        End Function

        Public Function GetNewParameter(ByVal name As String, ByVal value As Object) As DbParameter
            Return New NpgsqlParameter(name, If(value, DBNull.Value))
        End Function

        Public Function GetFirstRow(ByVal sql As String, Optional ByVal parameters As DbParameter() = Nothing) As DataRow
            Dim dt As DataTable = RunQuery(sql, parameters)
            If dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)
        End Function

        Public Function GetValue(ByVal sql As String, Optional ByVal parameters As DbParameter() = Nothing) As Object
            Dim row As DataRow = GetFirstRow(sql, parameters)
            If row Is Nothing OrElse row.Table.Columns.Count = 0 Then Return Nothing
            Return row(0)
        End Function

        Public Sub BeginTransaction()
            Dim connection As New NpgsqlConnection(m_ConnectionString)
            connection.Open()
            m_Transaction = connection.BeginTransaction()
        End Sub

        Public Sub CommitTransaction()
            EndTransaction(True)
        End Sub

        Public Sub RollbackTransaction()
            EndTransaction(False)
        End Sub

        Private Sub EndTransaction(ByVal commit As Boolean)
            If m_Transaction Is Nothing Then Return
            Dim connection As NpgsqlConnection = m_Transaction.Connection
            If commit Then m_Transaction.Commit() Else m_Transaction.Rollback()
            m_Transaction = Nothing
            connection.Dispose()
        End Sub
    End Class
End Namespace
