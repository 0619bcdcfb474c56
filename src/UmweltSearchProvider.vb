''' <summary>
''' Search provider that queries register entries from the database for the shared search framework.
''' The constructor fills the base class's identity, column-name and parameter fields. Search checks
''' the inherited read policy, asks LoadLiegs which property ids may be seen, and builds one SQL
''' statement from fixed joins, that id filter and the condition the base class builds from the
''' chosen parameters. It then wraps each row in a result entry. The shared Instance property only
''' holds a value; nothing in this class assigns it.
''' </summary>
Public Class UmweltSearchProvider
    Inherits TORTERIO.Search.SearchProviderBase

    Private Shared m_Instance As UmweltSearchProvider

    Public Shared Property Instance() As UmweltSearchProvider
        Get
            Return m_Instance
        End Get
        Set(ByVal value As UmweltSearchProvider)
            m_Instance = value
        End Set
    End Property

    Private m_ds As TORTERIO.XMLStructure.TORTERIODataSource

    Public Sub New(ByVal ds As TORTERIO.XMLStructure.TORTERIODataSource)
        m_Id = System.Guid.NewGuid
        m_ds = ds
        m_Name = "UmweltSearchProvider"
        m_DisplayName = "Suchen im Rechtemanagement"
        m_Description = m_DisplayName
        m_PluginName = "Rechtemanagement"
        m_PluginIcon = My.Resources.PlugInIcon

        ' These names refer to aliases produced by the query in Search (SortDate, ID, Katalog).
        m_SortDateColumn = "SortDate"
        m_ItemIDColumn = "ID"
        m_ItemTitleColumn = "Katalog"

        AddParameters()
    End Sub

    Private Sub AddParameters()
        ' The last argument of each parameter is the SQL expression it filters on. The
        ' isnull(b.x,a.x) forms mirror the select list, so a filter tests the same value that is
        ' displayed, with the b row overriding the a row.
        m_Parameters = New System.Collections.Generic.List(Of TORTERIO.Search.ISearchParameter)
        m_Parameters.Add(New TORTERIO.Search.SearchParameter("Verantwortung", "Verantwortlicher", GetType(String), TORTERIO.Search.ISearchParameter.Dataxs.contains, "Geben Sie eine PNR oder $PNR$ für die ausführende PNR ein", True, "isnull(b.verantwortung,a.verantwortung)"))
        m_Parameters.Add(New TORTERIO.Search.SearchParameter("Bearbeiter", "Zuständiger", GetType(String), TORTERIO.Search.ISearchParameter.Dataxs.contains, "Geben Sie eine PNR oder $PNR$ für die ausführende PNR ein", True, "isnull(b.Bearbeiter,a.bearbeiter)"))
        m_Parameters.Add(New TORTERIO.Search.SearchParameter("Termin", "Termin", GetType(String), "", True, "isnull(b.Termin,a.Termin)"))
        m_Parameters.Add(New TORTERIO.Search.SearchParameter("Erinnerung", "Erinnerung", GetType(String), "", True, "isnull(b.Erinnerung,a.Erinnerung)"))
        m_Parameters.Add(New TORTERIO.Search.SearchParameter("Obergruppe", "Obergruppe", GetType(String), "", True, "ogr.Name"))
        m_Parameters.Add(New TORTERIO.Search.SearchParameter("Untergruppe", "Untergruppe", GetType(String), "", True, "ugr.Name"))
        m_Parameters.Add(New TORTERIO.Search.SearchParameter("LiegID", "Liegenschaft", GetType(String), "", True, "a.LiegID"))
        ' isnull(...,0) makes entries without a b row, or with a null flag, compare as 0. This
        ' parameter is marked invertible and uses equals instead of contains.
        Dim param As New TORTERIO.Search.SearchParameter("Quittiert", "Quittiert", GetType(Boolean), Nothing, TORTERIO.SearchTypeEnum.CheckBox, "isnull(b.Quittiert,0)")
        param.IsInvertible = True
        param.SQLOperand = TORTERIO.Search.ISearchParameter.Operand.equals
        m_Parameters.Add(param)

    End Sub

    Public Overrides Function Search(ByVal Parameter As System.Collections.Generic.List(Of TORTERIO.Search.ISearchParameter)) As TORTERIO.Search.ISearchResultList
        Try
            ' Without read permission nothing is queried, and the function falls through to return
            ' Nothing, the same value it gives after an error.
            Dim pol As Secure.Interface.ISecurityPolicy = DRARALIOSecurityProvider.GetInheritedSecPolicy("Umweltmanagement")
            If pol.AllowRead Then
                Dim strs As String = ""
                Dim Liegs As String = LoadLiegs(pol)
                Dim SQL As String = ""

                SQL = SQL & "select a.autoid as idn ,a.CatalogID,a.AutoID,b.AutoID as id,a.CatalogOID,a.CatalogUID,a.BerID as ber_id,a.ItemIDRef,a.CatalogIDRef," & vbNewLine
                SQL = SQL & "a.Paragraph,a.RelevanteVerpflichtung,a.Nr,a.liegid,a.objekttyp,a.freigegeben," & vbNewLine
                ' Most columns take the b row's value when present and fall back to the a row's
                ' value. An empty Durchgefuehrt string becomes null, and a missing Quittiert
                ' becomes 0.
                SQL = SQL & "isnull(b.verpflichtungwie,a.verpflichtungwie) as verpflichtungWie  , isnull(b.Verantwortungsbemerkung,a.Verantwortungsbemerkung) as verantwortungsbemerkung," & vbNewLine
                SQL = SQL & "isnull(b.Verantwortung,a.verantwortung) as verantwortung,isnull(b.Bearbeiter,a.bearbeiter) as bearbeiter," & vbNewLine
                SQL = SQL & "isnull(b.Termin,a.termin) as termin,isnull(b.Erinnerung,a.erinnerung) as erinnerung,b.Bemerkung," &
                    "case when b.Durchgefuehrt = '' then null else b.Durchgefuehrt end Durchgefuehrt,b.UeberpruefungAbgeschlossen," & vbNewLine
                SQL = SQL & "case when b.Quittiert is null then 0 else b.Quittiert end Quittiert,b.Aspekt,b.Massnahmen,b.MassnahmenFrei,b.MassnahmenJahr,b.Messkriterium,b.TerminBemerkung,b.Vorkommnisse,b.Kriterium" & vbNewLine
                SQL = SQL & ",a.autoid as idn,a.autoid as id,a.itemcolor,ogr.Name as Obergruppe, ugr.Name as Untergruppe, def.Name as Katalog, def.LiegID as KatalogLigID" & vbNewLine
                SQL = SQL & ",convert(date,isnull(b.Erinnerung,a.erinnerung))as SortDate" & vbNewLine
                SQL = SQL & "from T_UMW_items b" & vbNewLine
                ' The right join keeps every a row and attaches the b row that references it with
                ' BerID 230, if there is one.
                SQL = SQL & "right join T_UMW_ITEMS a on b.ItemIDRef = a.autoid and b.BerID = " & 230 & vbNewLine
                SQL = SQL & "left join T_UMW_GRUPPEN as ogr on a.CatalogOID = ogr.AutoID" & vbNewLine
                SQL = SQL & "left join T_UMW_GRUPPEN as ugr on a.CatalogUID = ugr.AutoID" & vbNewLine
                ' The catalog is joined through b.CatalogID. An a row without a matching b row
                ' therefore gets null def columns and is dropped by the def.LiegID is not null
                ' test below.
                SQL = SQL & "left join T_UMW_DEFINITIONEN as def on b.CatalogID = def.AutoID and def.BerID = 200" & vbNewLine
                SQL = SQL & "left join T_LIEGENSCHAFT as lig on def.LiegID = lig.LIEGID" & vbNewLine
                SQL = SQL & "where a.BerID = " & 130 & " and (a.status is null or a.status <> 'del') and a.freigegeben = 1" & vbNewLine
                SQL = SQL & "and def.LiegID is not null" & vbNewLine
                SQL = SQL & "and (def.status is null or def.status <> 'del')" & vbNewLine

                ' An empty list means no property restriction. A restricted user with no visible
                ' ids gets "NULL", and IN (NULL) matches no row, so the search returns nothing
                ' rather than everything.
                If Liegs <> "" Then
                    SQL = SQL & " and def.LiegID in (" & Liegs & ")" & vbNewLine
                End If

                ' GetSQLWhere turns the chosen parameters into a condition string and creates
                ' query parameters through the data source. Only the string, Item1, is appended
                ' here, joined with AND.
                strs = GetSQLWhere(Parameter, True,
                    Function(name, value) m_ds.GetNewParameter(name, value)).Item1
                If strs <> "" Then
                    SQL = SQL & " AND " & strs & vbNewLine
                End If

                SQL = SQL & " order by lig.Wirtschaftskoerper,def.Name,ogr.Name,ugr.Name,Paragraph,Jahr,b.Paragraph" & vbNewLine

                Dim dt As DataTable = m_ds.RunQuery(SQL)
                Dim srL As New TORTERIO.Search.SearchResult
                ' A null table gives an empty result that also has no result columns.
                If Not dt Is Nothing Then
                    Dim PNRNameConverter As New TORTERIO.BLL.PNRNameConverter
                    Dim LiegConverter As New TORTERIO.BLL.LiegConverter
                    ' These text columns are added after the query and filled per row below, so
                    ' each entry's row carries text converted from the person numbers and the
                    ' catalog's property id.
                    dt.Columns.Add(New DataColumn("VerantwortungText", GetType(String)))
                    dt.Columns.Add(New DataColumn("BearbeiterText", GetType(String)))
                    dt.Columns.Add(New DataColumn("KatalogLiegText", GetType(String)))

                    AddResultColumns(srL)

                    For i As Integer = 0 To dt.Rows.Count - 1
                        ' Both person fields pass ", " as the converter parameter; the property
                        ' conversion passes none.
                        dt.Rows(i)("VerantwortungText") = PNRNameConverter.Convert(dt.Rows(i)("verantwortung"), GetType(String), ", ", Globalization.CultureInfo.CurrentCulture)
                        dt.Rows(i)("BearbeiterText") = PNRNameConverter.Convert(dt.Rows(i)("bearbeiter"), GetType(String), ", ", Globalization.CultureInfo.CurrentCulture)
                        dt.Rows(i)("KatalogLiegText") = LiegConverter.Convert(dt.Rows(i)("KatalogLigID"), GetType(String), Nothing, Globalization.CultureInfo.CurrentCulture)
                        srL.InsertResultEntry(New TORTERIO.Search.SearchResultEntryForDataRow(dt.Rows(i)), i)
                    Next
                End If
                Return srL
            End If
        Catch ex As Exception
            ' After the message the function returns Nothing.
            MsgBox("Fehler beim Suchen im Rechtsregister." & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Fehler...")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Builds a comma-separated list of quoted ids for the IN filter: ids of properties not
    ''' abandoned, plus "property-object" ids of objects not abandoned. For example, rows A1 and
    ''' A1-7 give 'A1','A1-7'.
    ''' </summary>
    Private Function LoadLiegs(ByVal pol As Secure.Interface.ISecurityPolicy) As String
        Dim strs As String = ""
        ' restricted is True unless the user can read and has a GroupLevel of 100 or less. It
        ' decides at the end whether an empty list becomes "NULL".
        Dim restricted As Boolean = Not (pol.AllowRead AndAlso pol.GroupLevel <= 100)
        Try
            Dim sql As String = ""

            sql = sql & "select liegid as rkv_id from t_liegenschaft where Aufgelassen is null" & vbNewLine
            sql = sql & "union" & vbNewLine
            ' A null objid makes the concatenated id null, and the loop below skips such rows.
            sql = sql & "select liegid +'-' + [objid] as rkv_id from t_objekt where AufgelassenDatum is null" & vbNewLine

            Dim dtl As DataTable = m_ds.RunQuery(sql)

            If Not dtl Is Nothing Then
                If pol.AllowRead AndAlso pol.GroupLevel <= 100 Then
                    ' keine einschränekn, darfst eh alles lesen
                Else
                    If pol.AllowRead Then
                        ' kann alles lesen, es geht aber auch was anderes:
                        ' ausfiltern was eingeschänkt ist
                        Dim ari As New ArrayList
                        For Each Row As DataRow In dtl.Rows
                            Try
                                ' Each id is checked against its own inherited policy. Ids denied
                                ' for reading, and ids whose lookup throws, are collected for
                                ' removal.
                                Dim policy As DRARALIOSecurityPolicy = DRARALIOSecurityProvider.GetInheritedSecPolicyProjectDependend("Umweltmanagement", Row("RKV_ID"))
                                If policy.AllowRead = False Then ari.Add(Row)
                            Catch ex As Exception
                                ari.Add(Row)
                            End Try
                        Next
                        ' hier nochmal durchgehen und die ausfiltern
                        For Each r As DataRow In ari
                            dtl.Rows.Remove(r)
                        Next
                    Else
                        ' kann gar nix lesen oder keine Sicherheitsprüfung
                    End If
                End If
                ' hier könnte man die Ids aus azl hernehmen, jedoch sind die leer, da ja hier nur die Inheriting Policy interessiert und nicht die auf einem Rechtseintrag vergebenen
                ' es wird daher die rkv_idn mittels GetInheritedPolicy ermittelt, daher sind azl oder azr irrelevant

                For Each r As Object In dtl.Rows
                    ' Null and empty ids are skipped. Embedded single quotes are doubled so each
                    ' id stays one SQL string literal.
                    If IsDBNull(r("rkv_id")) = False AndAlso r("rkv_id") IsNot String.Empty AndAlso r("rkv_id") <> "" Then
                        strs = strs & "'" & r("rkv_id").ToString.Replace("'", "''") & "',"
                    End If

                Next
                strs = strs.TrimEnd(",".ToCharArray)
                End If

        Catch ex As Exception
            ' On any error the list is empty. The test below turns that into "NULL" for restricted
            ' users, while unrestricted users search without a property filter.
            strs = ""
        End Try

        If strs = "" AndAlso restricted Then
            strs = "NULL"
        End If

        Return strs
    End Function

    ''' <summary>
    ''' Declares the result columns in display order. Each name must match a query alias or a column
    ''' added in Search. The last argument is False only for the property id, id, SortDate and the
    ''' three converted text columns. A null result is ignored.
    ''' </summary>
    Public Sub AddResultColumns(ByRef result As TORTERIO.Search.SearchResult)
        If result Is Nothing Then
        Else
            AddResultColumn(result, "Paragraph", "Paragraph", GetType(String), True)
            AddResultColumn(result, "RelevanteVerpflichtung", "Relevante Verpflichtung", GetType(String), True)
            AddResultColumn(result, "verpflichtungWie", "Verpflichtung Wie", GetType(String), True)
            AddResultColumn(result, "verantwortungsbemerkung", "Verantwortungsbemerkung", GetType(String), True)
            AddResultColumn(result, "verantwortung", "Verantwortung", GetType(String), True)
            AddResultColumn(result, "bearbeiter", "Bearbeiter", GetType(String), True)
            AddResultColumn(result, "termin", "Termin", GetType(String), True)
            AddResultColumn(result, "erinnerung", "Erinnerung", GetType(String), True)
            AddResultColumn(result, "Bemerkung", "Bemerkung", GetType(String), True)
            AddResultColumn(result, "Durchgefuehrt", "Durchgeführt", GetType(String), True)
            AddResultColumn(result, "UeberpruefungAbgeschlossen", "Überprüfung Abgeschlossen", GetType(String), True)
            AddResultColumn(result, "Quittiert", "Quittiert", GetType(Boolean), True)
            AddResultColumn(result, "Massnahmen", "Massnahmen", GetType(String), True)
            AddResultColumn(result, "MassnahmenFrei", "Massnahmen Frei", GetType(String), True)
            AddResultColumn(result, "MassnahmenJahr", "Massnahmen Jahr", GetType(String), True)
            AddResultColumn(result, "Obergruppe", "Obergruppe", GetType(String), True)
            AddResultColumn(result, "Untergruppe", "Untergruppe", GetType(String), True)
            AddResultColumn(result, "Katalog", "Katalog", GetType(String), True)
            AddResultColumn(result, "KatalogLigID", "KatalogLigID", GetType(String), False)
            AddResultColumn(result, "id", "id", GetType(String), False)
            AddResultColumn(result, "SortDate", "SortDate", GetType(DateTime), False)
            AddResultColumn(result, "VerantwortungText", "VerantwortungText", GetType(String), False)
            AddResultColumn(result, "BearbeiterText", "BearbeiterText", GetType(String), False)
            AddResultColumn(result, "KatalogLiegText", "KatalogLiegText", GetType(String), False)
        End If
    End Sub

End Class
