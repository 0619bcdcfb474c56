' Stand-in for the host business library's display converters (TORTERIO.BLL.PNRNameConverter, LiegConverter):
' a PNR list or a site id turned into the text shown, read from the active project's host data source.
Imports System.Globalization
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    ''' <summary>Turns a ";"-separated PNR list ("1000001;1000002;") into the persons' names.</summary>
    Public Class PNRNameConverter
        ''' <summary>The host's data source in the active project, as the program's settings name it.</summary>
        Public Shared ReadOnly Property DataSourceName As String
            Get
                Return PropertyService.Get("DataSource", "DRARALIO_SqlServer")
            End Get
        End Property
        Private ReadOnly m_Names As New Dictionary(Of String, String)

        ''' <summary>parameter is the text put between the names (", " when it is not a text).</summary>
        Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Dim names As New List(Of String)
            For Each pnr As String In value.ToString().Split(";"c)
                pnr = pnr.Trim()
                If pnr <> "" Then names.Add(GetName(pnr))
            Next
            Return String.Join(If(TryCast(parameter, String), ", "), names)
        End Function

        ''' <summary>The person's name, or the PNR itself when the person is not known.</summary>
        Private Function GetName(ByVal pnr As String) As String
            Dim name As String = Nothing
            If Not m_Names.TryGetValue(pnr, name) Then
                Dim ds As TORTERIODataSource = XMLProject.ActiveProject.GetDataSource(DataSourceName)
                Dim found As Object = ds.GetValue("select rtrim(ident) from t_fms_person where pnr = @pnr", {ds.GetNewParameter("@pnr", pnr)})
                name = If(found Is Nothing OrElse IsDBNull(found) OrElse CStr(found) = "", pnr, CStr(found))
                m_Names(pnr) = name
            End If
            Return name
        End Function
    End Class

    ''' <summary>
    ''' Turns a site id ("100001") or object id ("100001-001") into the site text: the site's name, the object's
    ''' description after ", " if there is one, and the id in brackets.
    ''' </summary>
    Public Class LiegConverter
        Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object
            If value Is Nothing OrElse IsDBNull(value) OrElse value.ToString() = "" Then Return ""
            Dim id As String = value.ToString()
            Dim ds As TORTERIODataSource = XMLProject.ActiveProject.GetDataSource(PNRNameConverter.DataSourceName)
            Dim row As DataRow = ds.GetFirstRow(
                "select l.wirtschaftskoerper, o.bez from t_liegenschaft l " &
                "left join t_objekt o on o.liegid = l.liegid and l.liegid || '-' || o.objid = @id " &
                "where l.liegid = split_part(@id, '-', 1)", {ds.GetNewParameter("@id", id)})
            If row Is Nothing Then Return id
            Dim text As String = row("wirtschaftskoerper").ToString()
            If row("bez").ToString() <> "" Then text &= ", " & row("bez").ToString()
            Return text & " (" & id & ")"
        End Function
    End Class
End Namespace
