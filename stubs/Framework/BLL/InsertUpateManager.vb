' Stand-in for the host's TORTERIO.BLL.InsertUpateManager: collects column values and builds one
' parameterised INSERT or UPDATE for a table; values are brought to the column's type first, as
' SQL Server converted them implicitly.
Imports System.Data.Common
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    Public Class InsertUpateManager
        Private Shared ReadOnly s_ColumnTypes As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_ds As TORTERIODataSource
        Private ReadOnly m_TableName As String
        Private ReadOnly m_Data As New List(Of KeyValuePair(Of String, Object))
        Private ReadOnly m_Where As New List(Of KeyValuePair(Of String, Object))

        Public Sub New(ByVal ds As TORTERIODataSource, ByVal tableName As String)
            m_ds = ds
            m_TableName = tableName.Trim().ToLowerInvariant()
        End Sub

        Public Sub AddDataParameter(ByVal column As String, ByVal value As Object)
            m_Data.Add(New KeyValuePair(Of String, Object)(column.Trim().ToLowerInvariant(), value))
        End Sub

        Public Sub AddWhereParameter(ByVal column As String, ByVal value As Object)
            m_Where.Add(New KeyValuePair(Of String, Object)(column.Trim().ToLowerInvariant(), value))
        End Sub

        Public Function PerformInsert() As Integer
            Dim params As New List(Of DbParameter)
            Dim names As New List(Of String)
            For Each kv In m_Data
                names.Add("@p" & params.Count)
                params.Add(m_ds.GetNewParameter("@p" & params.Count, ToColumnType(kv.Key, kv.Value)))
            Next
            Dim sql As String = "INSERT INTO " & m_TableName & " (" & String.Join(", ", m_Data.Select(Function(kv) kv.Key)) &
                                ") VALUES (" & String.Join(", ", names) & ")"
            Return m_ds.ExcecuteNonQuery(sql, params.ToArray())
        End Function

        Public Function PerformUpdate() As Integer
            Dim params As New List(Of DbParameter)
            Dim sets As New List(Of String)
            For Each kv In m_Data
                sets.Add(kv.Key & " = @p" & params.Count)
                params.Add(m_ds.GetNewParameter("@p" & params.Count, ToColumnType(kv.Key, kv.Value)))
            Next
            Dim conds As New List(Of String)
            For Each kv In m_Where
                Dim v As Object = ToColumnType(kv.Key, kv.Value)
                If v Is DBNull.Value Then
                    conds.Add(kv.Key & " IS NULL")
                Else
                    conds.Add(kv.Key & " = @p" & params.Count)
                    params.Add(m_ds.GetNewParameter("@p" & params.Count, v))
                End If
            Next
            Dim sql As String = "UPDATE " & m_TableName & " SET " & String.Join(", ", sets)
            If conds.Count > 0 Then sql &= " WHERE " & String.Join(" AND ", conds)
            Return m_ds.ExcecuteNonQuery(sql, params.ToArray())
        End Function

        ''' <summary>Converts a value to the .NET type of the column's PostgreSQL type.</summary>
        Private Function ToColumnType(ByVal column As String, ByVal value As Object) As Object
            If value Is Nothing OrElse value Is DBNull.Value Then Return DBNull.Value
            Dim pgType As String = Nothing
            If Not ColumnTypes().TryGetValue(column, pgType) Then Return value
            Select Case pgType
                Case "integer", "smallint", "bigint", "numeric", "double precision", "real"
                    If TypeOf value Is Boolean Then Return If(CBool(value), 1, 0)
                    If TypeOf value Is String AndAlso CStr(value).Trim() = "" Then Return DBNull.Value
                    If pgType = "integer" OrElse pgType = "smallint" Then Return CInt(value)
                    If pgType = "bigint" Then Return CLng(value)
                    Return CDec(value)
                Case "text", "character varying", "character"
                    If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss")
                    Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
                Case "boolean"
                    Return CBool(value)
                Case "timestamp without time zone", "timestamp with time zone", "date"
                    If TypeOf value Is String AndAlso CStr(value).Trim() = "" Then Return DBNull.Value
                    Return CDate(value)
            End Select
            Return value
        End Function

        Private Function ColumnTypes() As Dictionary(Of String, String)
            SyncLock s_ColumnTypes
                Dim types As Dictionary(Of String, String) = Nothing
                If Not s_ColumnTypes.TryGetValue(m_TableName, types) Then
                    types = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    Dim dt As DataTable = m_ds.RunQuery("select column_name, data_type from information_schema.columns where table_name = @t",
                                                        {m_ds.GetNewParameter("@t", m_TableName)})
                    For Each r As DataRow In dt.Rows
                        types(CStr(r("column_name"))) = CStr(r("data_type"))
                    Next
                    s_ColumnTypes(m_TableName) = types
                End If
                Return types
            End SyncLock
        End Function
    End Class
End Namespace
