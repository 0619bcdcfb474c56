' Stand-in for the host's business layer TORTERIO.BLL.FMUmweltRechtsregisterLayer: the legal register over
' t_umw_definitionen (berid 100 definition, 200 register of a site), t_umw_gruppen (110 top group, 120 sub group),
' t_umw_items (130 definition item, 230 register item) and t_umw_items_quittiert.
Imports System.Data.Common
Imports TORTERIO.BLL.Uwm
Imports TORTERIO.RKVView
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    Public Class FMUmweltRechtsregisterLayer

        Private Const Live As String = "(status is null or status <> 'del')"
        ' order of groups and items: the sort text, right-aligned, then the id
        Private Const SortKey As String = "lpad(replace(coalesce({0}sortierung, ''), ' ', ''), 10, '0'), {0}autoid"

        Private Shared Function X8(ByVal d As Date?) As Object
            If d.HasValue Then Return d.Value.ToString("yyyyMMdd")
            Return DBNull.Value
        End Function

        ''' <summary>A PNR list in the stored form: each PNR followed by ";" ("1000001;1000002;").</summary>
        Private Shared Function PnrList(ByVal pnrs As String) As String
            Dim parts() As String = If(pnrs, "").Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            Return String.Concat(parts.Select(Function(x) x.Trim() & ";"))
        End Function

        Private Shared Function Text(ByVal r As DataRow, ByVal column As String) As String
            Return If(IsDBNull(r(column)), "", r(column).ToString())
        End Function

        Private Shared Function Int(ByVal r As DataRow, ByVal column As String) As Integer
            Return If(IsDBNull(r(column)), 0, CInt(Val(r(column).ToString())))
        End Function

        Private Shared Function CurrentUserId() As Integer
            Return DRARALIOSecurityProvider.CurrentUser.ID
        End Function

#Region "Registers"

        ''' <summary>Head row of a definition (or of a site's register): IDN, Name, Description, Footer, GueltigBis, CreateDT; Nothing if missing.</summary>
        Public Shared Function SelectRechtsregisterRef(ByVal id As Integer, ByVal ds As TORTERIODataSource) As DataRow
            Return ds.GetFirstRow("select autoid as idn, autoid, name, coalesce(beschreibung, '') as description, footers as footer, " &
                                  "coalesce(gueltigbis, '') as gueltigbis, coalesce(to_char(crdat, 'DD.MM.YYYY'), '') as createdt " &
                                  "from t_umw_definitionen where autoid = @id", P(ds, "@id", id))
        End Function

        ''' <summary>All live register definitions: autoid, idn, name, description.</summary>
        Public Shared Function SelectRechtsregisterRef(ByVal ds As TORTERIODataSource) As DataTable
            Return ds.RunQuery("select autoid, autoid as idn, name, beschreibung as description from t_umw_definitionen " &
                               "where berid = 100 and " & Live & " order by " & String.Format(SortKey, ""))
        End Function

        ''' <summary>Head row of a site's register: IDN, IDT (site), CatalogIdRef, Name, Description, Administrators, Responsibles, LastCheck, NextCheck, Footer, CreateDT; Nothing if missing.</summary>
        Public Shared Function SelectRechtsregisterIns(ByVal id As Integer, ByVal ds As TORTERIODataSource) As DataRow
            Return ds.GetFirstRow("select autoid as idn, autoid, liegid as idt, catalogidref, name, coalesce(beschreibung, '') as description, " &
                                  "administrators, responsibles, lastcheck, nextcheck, footers as footer, jahr, " &
                                  "coalesce(to_char(crdat, 'DD.MM.YYYY'), '') as createdt from t_umw_definitionen where berid = 200 and autoid = @id",
                                  P(ds, "@id", id))
        End Function

        ''' <summary>The live registers of a site (autoid, name), newest first.</summary>
        Public Shared Function SelectRechtsregisterIns(ByVal ds As TORTERIODataSource, ByVal rkvId As String) As DataTable
            Return ds.RunQuery("select autoid, autoid as idn, name, catalogidref from t_umw_definitionen " &
                               "where berid = 200 and liegid = @rkv and " & Live & " order by autoid desc", P(ds, "@rkv", rkvId))
        End Function

        ''' <summary>True if the site has a live register of that year (column jahr or the name ending "- year").</summary>
        Public Shared Function RechtsregisterVorhanden(ByVal ds As TORTERIODataSource, ByVal rkvId As String, ByVal jahr As String) As Boolean
            Dim dt As DataTable = ds.RunQuery("select autoid from t_umw_definitionen where berid = 200 and liegid = @rkv and " & Live &
                                              " and (jahr::text = @jahr or btrim(name) like '%- ' || @jahr)", P(ds, "@rkv", rkvId, "@jahr", CStr(jahr).Trim()))
            Return dt.Rows.Count > 0
        End Function

        ''' <summary>
        ''' Creates the register of a site for a definition (name "definition - year"; the year is also kept in jahr);
        ''' sort order and footnotes come from the definition. Returns the new id.
        ''' </summary>
        Public Shared Function InsertRechtsregisterIns(ByVal name As String, ByVal description As String, ByVal rkvId As String, ByVal defId As Integer,
                                                       ByVal uid As Integer, ByVal ds As TORTERIODataSource) As Integer
            Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(name, "-\s*(\d{4})\s*$")
            Dim jahr As Object = If(m.Success, CObj(CInt(m.Groups(1).Value)), DBNull.Value)
            Return CInt(ds.GetValue("insert into t_umw_definitionen (berid, name, beschreibung, catalogidref, liegid, jahr, sortierung, footers, cruid, crdat) " &
                                    "select 200, @name, @beschreibung, @def, @rkv, @jahr, d.sortierung, d.footers, @uid, localtimestamp " &
                                    "from (select 1) x left join t_umw_definitionen d on d.autoid = @def returning autoid",
                                    P(ds, "@name", name, "@beschreibung", description, "@def", defId, "@rkv", rkvId, "@jahr", jahr, "@uid", uid)))
        End Function

        Public Shared Sub UpdateRechtsregisterRef(ByVal id As Integer, ByVal name As String, ByVal description As String, ByVal footer As String,
                                                  ByVal gueltigBis As String, ByVal uid As Integer, ByVal createDt As String, ByVal ds As TORTERIODataSource)
            ds.ExcecuteNonQuery("update t_umw_definitionen set name = @name, beschreibung = @beschreibung, footers = @footer, gueltigbis = @gueltigbis, " &
                                "chuid = @uid, chdat = localtimestamp where autoid = @id",
                                P(ds, "@name", name, "@beschreibung", description, "@footer", footer, "@gueltigbis", gueltigBis, "@uid", uid, "@id", id))
        End Sub

        ''' <summary>
        ''' Copies a definition with its live groups and items under a new name. Items keep their itemdefid, so registers
        ''' of the old definition can be compared with the new one; without copyAnlagendaten the items taken from the plant
        ''' management (fromanlagen) are left out.
        ''' </summary>
        Public Shared Function CopyREGDef(ByVal defId As Integer, ByVal newName As String, ByVal ds As TORTERIODataSource, ByVal copyAnlagendaten As Boolean) As Integer
            Dim uid As Integer = CurrentUserId()
            Dim newId As Integer = CInt(ds.GetValue("insert into t_umw_definitionen (berid, name, beschreibung, sortierung, footers, gueltigbis, cruid, crdat) " &
                                                    "select berid, @name, beschreibung, sortierung, footers, gueltigbis, @uid, localtimestamp " &
                                                    "from t_umw_definitionen where autoid = @def returning autoid", P(ds, "@name", newName, "@uid", uid, "@def", defId)))
            Dim groupIds As New Dictionary(Of Integer, Integer)
            For Each g As DataRow In ds.RunQuery("select * from t_umw_gruppen where catalogid = @def and berid in (110, 120) and " & Live &
                                                 " order by berid", P(ds, "@def", defId)).Rows
                Dim ogrp As Object = DBNull.Value
                If g("berid") = 120 Then
                    If Not groupIds.ContainsKey(Int(g, "ogrpid")) Then Continue For
                    ogrp = groupIds(Int(g, "ogrpid"))
                End If
                groupIds(CInt(g("autoid"))) = CInt(ds.GetValue("insert into t_umw_gruppen (berid, catalogid, ogrpid, name, sortierung, cruid) " &
                                                               "values (@berid, @def, @ogrp, @name, @sort, @uid) returning autoid",
                                                               P(ds, "@berid", g("berid"), "@def", newId, "@ogrp", ogrp, "@name", g("name"), "@sort", g("sortierung"), "@uid", uid)))
            Next
            For Each it As DataRow In ds.RunQuery("select autoid, catalogoid, cataloguid, fromanlagen from t_umw_items where berid = 130 and catalogidref = @def and " & Live,
                                                  P(ds, "@def", defId)).Rows
                If Not groupIds.ContainsKey(Int(it, "catalogoid")) OrElse Not groupIds.ContainsKey(Int(it, "cataloguid")) Then Continue For
                If Not copyAnlagendaten AndAlso Int(it, "fromanlagen") = 1 Then Continue For
                ds.ExcecuteNonQuery("insert into t_umw_items (berid, catalogid, catalogidref, catalogoid, cataloguid, itemdefid, sortierung, nr, paragraph, " &
                                    "relevanteverpflichtung, verpflichtungwie, verantwortungsbemerkung, verantwortung, bearbeiter, termin, erinnerung, freigegeben, " &
                                    "fromanlagen, liegid, objekttyp, itemcolor, schlagwort, cruid) " &
                                    "select 130, @def, @def, @oid, @uid2, coalesce(itemdefid, autoid), sortierung, nr, paragraph, relevanteverpflichtung, verpflichtungwie, " &
                                    "verantwortungsbemerkung, verantwortung, bearbeiter, termin, erinnerung, freigegeben, fromanlagen, liegid, objekttyp, itemcolor, " &
                                    "schlagwort, @uid from t_umw_items where autoid = @id",
                                    P(ds, "@def", newId, "@oid", groupIds(Int(it, "catalogoid")), "@uid2", groupIds(Int(it, "cataloguid")), "@uid", uid, "@id", it("autoid")))
            Next
            Return newId
        End Function

        ''' <summary>Makes sure the document category of the register documents (802) exists.</summary>
        Public Shared Sub AddDocCategories(ByVal ds As TORTERIODataSource)
            ds.ExcecuteNonQuery("insert into t_doc_kategorien (kategorie, name, sortierung) select 802, 'Rechtsregister', 1 " &
                                "where not exists (select 1 from t_doc_kategorien where kategorie = 802)")
        End Sub

        ''' <summary>Document key of an item: "site-C&lt;register&gt;-COG&lt;top group&gt;-CUG&lt;sub group&gt;-ID&lt;definition item&gt;".</summary>
        Public Shared Function GetItemDocRKVId(ByVal rkvId As String, ByVal catalogId As Integer, ByVal catalogOID As Integer, ByVal catalogUID As Integer,
                                               ByVal itemId As Integer) As String
            Return String.Format("{0}-C{1}-COG{2}-CUG{3}-ID{4}", rkvId, catalogId, catalogOID, catalogUID, itemId)
        End Function

        Public Shared Function GetItemDocRKVId(ByVal rkvId As String, ByVal item As CatalogItemRightsRef) As String
            Return GetItemDocRKVId(rkvId, item.CatalogId, item.OGroupId, item.UGroupId, item.Id)
        End Function

#End Region

#Region "Groups"

        ''' <summary>Top groups of a definition: IDN, CatalogID, Description. With a register (insId) and a person or acknowledgement filter, only groups with matching register items.</summary>
        Public Shared Function SelectOGroups(ByVal catId As Integer, ByVal pnr As String, ByVal onlyQuitt As Boolean, ByVal ds As TORTERIODataSource,
                                             ByVal onlyNotQuitt As Boolean, ByVal insId As Integer) As DataTable
            Dim sql As String = "select g.autoid as idn, g.autoid, g.catalogid, g.name as description, g.name from t_umw_gruppen g " &
                                "where g.berid = 110 and g.catalogid = @cat and (g.status is null or g.status <> 'del')"
            Dim filter As String = RegisterItemFilter(pnr, onlyQuitt, onlyNotQuitt)
            If insId > 0 AndAlso filter <> "" Then
                sql &= " and exists (select 1 from t_umw_items r where r.berid = 230 and r.catalogid = @ins and r.catalogoid = g.autoid" & filter & ")"
            End If
            Return ds.RunQuery(sql & " order by " & String.Format(SortKey, "g."), P(ds, "@cat", catId, "@ins", insId, "@pnr", If(pnr, "")))
        End Function

        ''' <summary>All sub groups of a definition: IDN, CatalogID, OGroupId, Description.</summary>
        Public Shared Function SelectAllUGroups(ByVal catId As Integer, ByVal pnr As String, ByVal onlyQuitt As Boolean, ByVal ds As TORTERIODataSource,
                                                ByVal onlyNotQuitt As Boolean) As DataTable
            Return SelectUGroups(catId, -1, pnr, onlyQuitt, ds, onlyNotQuitt)
        End Function

        ''' <summary>Sub groups of a top group (all of the definition for ogrpId -1): IDN, autoid, CatalogID, OGroupId, Description.</summary>
        Public Shared Function SelectUGroups(ByVal catId As Integer, ByVal ogrpId As Integer, ByVal pnr As String, ByVal onlyQuitt As Boolean,
                                             ByVal ds As TORTERIODataSource, ByVal onlyNotQuitt As Boolean) As DataTable
            Return ds.RunQuery("select g.autoid as idn, g.autoid, g.catalogid, g.ogrpid as ogroupid, g.name as description, g.name from t_umw_gruppen g " &
                               "where g.berid = 120 and g.catalogid = @cat and (@og = -1 or g.ogrpid = @og) and (g.status is null or g.status <> 'del') " &
                               "order by " & String.Format(SortKey, "g."), P(ds, "@cat", catId, "@og", ogrpId))
        End Function

        Public Shared Function InsertOGroup(ByVal catId As Integer, ByVal name As String, ByVal ds As TORTERIODataSource) As Integer
            Return InsertGroup(110, catId, DBNull.Value, name, ds)
        End Function

        Public Shared Function InsertUGroup(ByVal catId As Integer, ByVal ogrpId As Integer, ByVal name As String, ByVal ds As TORTERIODataSource) As Integer
            Return InsertGroup(120, catId, ogrpId, name, ds)
        End Function

        ''' <summary>Appends a group at the end of its level; returns the new id.</summary>
        Private Shared Function InsertGroup(ByVal berid As Integer, ByVal catId As Integer, ByVal ogrpId As Object, ByVal name As String, ByVal ds As TORTERIODataSource) As Integer
            Return CInt(ds.GetValue("insert into t_umw_gruppen (berid, catalogid, ogrpid, name, sortierung, cruid) " &
                                    "select @berid, @cat, @og, @name, (coalesce(max(nullif(regexp_replace(sortierung, '[^0-9]', '', 'g'), '')::numeric), 0) + 1)::text, @uid " &
                                    "from t_umw_gruppen where berid = @berid and catalogid = @cat and ogrpid is not distinct from @og returning autoid",
                                    P(ds, "@berid", berid, "@cat", catId, "@og", ogrpId, "@name", name, "@uid", CurrentUserId())))
        End Function

        Public Shared Sub UpdateOGroup(ByVal grp As CatalogGroup, ByVal ds As TORTERIODataSource)
            ds.ExcecuteNonQuery("update t_umw_gruppen set name = @name, chuid = @uid, chdat = localtimestamp where autoid = @id",
                                P(ds, "@name", grp.Name, "@uid", CurrentUserId(), "@id", grp.Id))
        End Sub

        Public Shared Sub UpdateUGroup(ByVal grp As CatalogUGroup, ByVal ds As TORTERIODataSource)
            ds.ExcecuteNonQuery("update t_umw_gruppen set name = @name, chuid = @uid, chdat = localtimestamp where autoid = @id",
                                P(ds, "@name", grp.Name, "@uid", CurrentUserId(), "@id", grp.Id))
        End Sub

        ''' <summary>Marks the top group, its sub groups and their definition items deleted.</summary>
        Public Shared Sub DeleteOGroup(ByVal catId As Integer, ByVal ogrpId As Integer, ByVal ds As TORTERIODataSource, ByVal uid As Integer)
            Dim prm() As DbParameter = P(ds, "@cat", catId, "@og", ogrpId, "@uid", uid)
            ds.ExcecuteNonQuery("update t_umw_items set status = 'del', chuid = @uid, chdat = localtimestamp where berid = 130 and catalogidref = @cat and catalogoid = @og; " &
                                "update t_umw_gruppen set status = 'del', chuid = @uid, chdat = localtimestamp where catalogid = @cat and " &
                                "((berid = 110 and autoid = @og) or (berid = 120 and ogrpid = @og))", prm)
        End Sub

        ''' <summary>Marks the sub group and its definition items deleted.</summary>
        Public Shared Sub DeleteUGroup(ByVal catId As Integer, ByVal ogrpId As Integer, ByVal ugrpId As Integer, ByVal ds As TORTERIODataSource, ByVal uid As Integer)
            ds.ExcecuteNonQuery("update t_umw_items set status = 'del', chuid = @uid, chdat = localtimestamp where berid = 130 and catalogidref = @cat and catalogoid = @og and cataloguid = @ug; " &
                                "update t_umw_gruppen set status = 'del', chuid = @uid, chdat = localtimestamp where berid = 120 and catalogid = @cat and autoid = @ug",
                                P(ds, "@cat", catId, "@og", ogrpId, "@ug", ugrpId, "@uid", uid))
        End Sub

        ''' <summary>Id of the live top group of that name in the definition, -1 if none.</summary>
        Public Shared Function SelectOGroupIdByName(ByVal ds As TORTERIODataSource, ByVal catId As Integer, ByVal name As String) As Integer
            Dim v As Object = ds.GetValue("select min(autoid) from t_umw_gruppen where berid = 110 and catalogid = @cat and name = @name and " & Live,
                                          P(ds, "@cat", catId, "@name", If(name, "")))
            Return If(v Is Nothing OrElse IsDBNull(v), -1, CInt(v))
        End Function

        Public Shared Function SelectUGroupIdByName(ByVal ds As TORTERIODataSource, ByVal catId As Integer, ByVal ogrpId As Integer, ByVal name As String) As Integer
            Dim v As Object = ds.GetValue("select min(autoid) from t_umw_gruppen where berid = 120 and catalogid = @cat and ogrpid = @og and name = @name and " & Live,
                                          P(ds, "@cat", catId, "@og", ogrpId, "@name", If(name, "")))
            Return If(v Is Nothing OrElse IsDBNull(v), -1, CInt(v))
        End Function

        ''' <summary>True if the top group holds a live definition item (of the given item list, if any).</summary>
        Public Shared Function HasOGroupItems(ByVal ds As TORTERIODataSource, ByVal catId As Integer, ByVal insId As Integer, ByVal ogrpId As Integer,
                                              ByVal listOfItemDefIds As List(Of Integer)) As Boolean
            Return HasUGroupItems(ds, catId, insId, ogrpId, -1, listOfItemDefIds)
        End Function

        Public Shared Function HasUGroupItems(ByVal ds As TORTERIODataSource, ByVal catId As Integer, ByVal insId As Integer, ByVal ogrpId As Integer,
                                              ByVal ugrpId As Integer, ByVal listOfItemDefIds As List(Of Integer)) As Boolean
            Dim ids() As Integer = If(listOfItemDefIds Is Nothing, Nothing, listOfItemDefIds.ToArray())
            Return ds.RunQuery("select 1 from t_umw_items where berid = 130 and catalogidref = @cat and catalogoid = @og and (@ug = -1 or cataloguid = @ug) and " & Live &
                               If(ids Is Nothing, "", " and autoid = any(@ids)") & " limit 1",
                               P(ds, "@cat", catId, "@og", ogrpId, "@ug", ugrpId, "@ids", ids)).Rows.Count > 0
        End Function

        ''' <summary>True if live register items (berid 230) refer to definition items of the group / sub group / item.</summary>
        Public Shared Function HasReferences(ByVal catId As Integer, ByVal ogrpId As Integer, ByVal ds As TORTERIODataSource) As Boolean
            Return HasReferences(catId, ogrpId, -1, -1, ds)
        End Function

        Public Shared Function HasReferences(ByVal catId As Integer, ByVal ogrpId As Integer, ByVal ugrpId As Integer, ByVal ds As TORTERIODataSource) As Boolean
            Return HasReferences(catId, ogrpId, ugrpId, -1, ds)
        End Function

        Public Shared Function HasReferences(ByVal catId As Integer, ByVal ogrpId As Integer, ByVal ugrpId As Integer, ByVal itemId As Integer, ByVal ds As TORTERIODataSource) As Boolean
            Return ds.RunQuery("select 1 from t_umw_items r join t_umw_items d on d.autoid = r.itemidref " &
                               "where r.berid = 230 and (r.status is null or r.status <> 'del') and d.catalogidref = @cat and d.catalogoid = @og " &
                               "and (@ug = -1 or d.cataloguid = @ug) and (@id = -1 or d.autoid = @id) limit 1",
                               P(ds, "@cat", catId, "@og", ogrpId, "@ug", ugrpId, "@id", itemId)).Rows.Count > 0
        End Function

#End Region

#Region "Definition items"

        ''' <summary>
        ''' Live items of a sub group of a definition. Filters: a site (entry of the liegid list), a text, only items with a
        ''' site or object type assignment, only items not released.
        ''' </summary>
        Public Shared Function SelectItems(ByVal catId As Integer, ByVal ogrpId As Integer, ByVal ugrpId As Integer, ByVal liegIdSelected As String,
                                           ByVal ds As TORTERIODataSource, ByVal textfilter As String, ByVal onlyWithLiegZuweisung As Boolean,
                                           ByVal nichtFreigegebene As Boolean) As List(Of CatalogItemRightsRef)
            Dim sql As String = "select * from t_umw_items d where d.berid = 130 and d.catalogidref = @cat and d.catalogoid = @og and d.cataloguid = @ug " &
                                "and (d.status is null or d.status <> 'del')"
            If Not String.IsNullOrEmpty(liegIdSelected) Then sql &= " and position(',' || @lieg || ',' in ',' || replace(coalesce(d.liegid, ''), ' ', '') || ',') > 0"
            If Not String.IsNullOrEmpty(textfilter) Then sql &= TextFilterSql
            If onlyWithLiegZuweisung Then sql &= " and (coalesce(d.liegid, '') <> '' or coalesce(d.objekttyp, '') <> '')"
            If nichtFreigegebene Then sql &= " and coalesce(d.freigegeben, 0) = 0"
            Dim result As New List(Of CatalogItemRightsRef)
            For Each r As DataRow In ds.RunQuery(sql & " order by " & String.Format(SortKey, "d."),
                                                 P(ds, "@cat", catId, "@og", ogrpId, "@ug", ugrpId, "@lieg", If(liegIdSelected, ""), "@text", If(textfilter, ""))).Rows
                Dim item As New CatalogItemRightsRef(0, "", "", "", "", "", "", "", "", "", "", "", "", "", "")
                Fill(item, r)
                item.CatalogId = catId
                result.Add(item)
            Next
            Return result
        End Function

        Private Const TextFilterSql As String = " and (d.nr like '%' || @text || '%' or d.paragraph like '%' || @text || '%' or d.relevanteverpflichtung like '%' || @text || '%' " &
                                                "or d.verpflichtungwie like '%' || @text || '%' or d.verantwortungsbemerkung like '%' || @text || '%' or d.schlagwort like '%' || @text || '%')"

        ''' <summary>Sets the item from a t_umw_items row: the definition's fields from d_*, else the row's own.</summary>
        Private Shared Sub Fill(ByVal item As CatalogItemRightsRef, ByVal r As DataRow)
            item.Id = Int(r, "autoid")
            item.DbId = Int(r, "autoid")
            item.OGroupId = Int(r, "catalogoid")
            item.UGroupId = Int(r, "cataloguid")
            item.ItemColor = Int(r, "itemcolor")
            item.Nr = Int(r, "nr")
            item.Paragraph = Text(r, "paragraph")
            item.RelevanteVerpflichtung = Text(r, "relevanteverpflichtung")
            item.VerpflichtungWie = Text(r, "verpflichtungwie")
            item.Verantwortungsbemerkung = Text(r, "verantwortungsbemerkung")
            item.Verantwortung = Text(r, "verantwortung")
            item.Bearbeiter = Text(r, "bearbeiter")
            item.Termin = CatalogItemRightsRef.FromX8(Text(r, "termin"))
            item.Erinnerung = CatalogItemRightsRef.FromX8(Text(r, "erinnerung"))
            item.Freigegeben = Int(r, "freigegeben") <> 0
            item.Liegenschaft = Text(r, "liegid")
            item.Objekttyp = Text(r, "objekttyp")
            item.Bemerkung = Text(r, "bemerkung")
            item.Durchgefuehrt = CatalogItemRightsRef.FromX8(Text(r, "durchgefuehrt"))
            item.UeberpruefungAbgeschlossen = Text(r, "ueberpruefungabgeschlossen")
            item.Quittiert = Int(r, "quittiert") <> 0
            item.Schlagwort = Text(r, "schlagwort")
            item.FromAnlagen = Int(r, "fromanlagen") <> 0
        End Sub

        Public Shared Function SelectItemNumber(ByVal dbId As Integer, ByVal ds As TORTERIODataSource) As Integer
            Dim v As Object = ds.GetValue("select nr from t_umw_items where autoid = @id", P(ds, "@id", dbId))
            Return If(v Is Nothing OrElse IsDBNull(v), 0, CInt(Val(v.ToString())))
        End Function

        ''' <summary>Numbers the live items of a definition 1, 2, ... in the order of top group, sub group and item.</summary>
        Public Shared Sub UpdateItemsNumbers(ByVal catId As Integer, ByVal ds As TORTERIODataSource)
            ds.ExcecuteNonQuery("update t_umw_items i set nr = n.rn::text from (select d.autoid, row_number() over (order by " &
                                String.Format(SortKey, "og.") & ", " & String.Format(SortKey, "ug.") & ", " & String.Format(SortKey, "d.") & ") as rn " &
                                "from t_umw_items d join t_umw_gruppen og on og.autoid = d.catalogoid join t_umw_gruppen ug on ug.autoid = d.cataloguid " &
                                "where d.berid = 130 and d.catalogidref = @cat and (d.status is null or d.status <> 'del')) n " &
                                "where i.autoid = n.autoid and i.nr is distinct from n.rn::text", P(ds, "@cat", catId))
        End Sub

        ''' <summary>The number a new item at the end of the sub group gets: one more than the items up to that sub group.</summary>
        Public Shared Function GetNextItemNumberRights(ByVal catId As Integer, ByVal ogrpId As Integer, ByVal ugrpId As Integer, ByVal ds As TORTERIODataSource) As Integer
            Return CInt(ds.GetValue("select count(d.autoid) + 1 from t_umw_gruppen tog join t_umw_gruppen tug on tug.autoid = @ug, " &
                                    "t_umw_items d join t_umw_gruppen og on og.autoid = d.catalogoid join t_umw_gruppen ug on ug.autoid = d.cataloguid " &
                                    "where tog.autoid = @og and d.berid = 130 and d.catalogidref = @cat and (d.status is null or d.status <> 'del') " &
                                    "and (" & String.Format(SortKey, "og.") & ", " & String.Format(SortKey, "ug.") & ") <= (" &
                                    String.Format(SortKey, "tog.") & ", " & String.Format(SortKey, "tug.") & ")",
                                    P(ds, "@cat", catId, "@og", ogrpId, "@ug", ugrpId)))
        End Function

        ''' <summary>Appends a definition item to the sub group; siteOrPnr is its site when the item names none. Returns the new id.</summary>
        Public Shared Function InsertItemRights(ByVal catId As Integer, ByVal ogrpId As Integer, ByVal ugrpId As Integer, ByVal siteOrPnr As String,
                                                ByVal item As CatalogItemRightsRef, ByVal ds As TORTERIODataSource) As Integer
            Dim lieg As String = If(String.IsNullOrEmpty(item.Liegenschaft), siteOrPnr, item.Liegenschaft)
            Dim id As Integer = CInt(ds.GetValue("insert into t_umw_items (berid, catalogid, catalogidref, catalogoid, cataloguid, nr, sortierung, paragraph, " &
                "relevanteverpflichtung, verpflichtungwie, verantwortungsbemerkung, verantwortung, bearbeiter, termin, erinnerung, liegid, objekttyp, schlagwort, cruid) " &
                "select 130, @cat, @cat, @og, @ug, @nr, (coalesce(max(nullif(regexp_replace(sortierung, '[^0-9]', '', 'g'), '')::numeric), 0) + 1)::text, @paragraph, " &
                "@relevant, @wie, @vbem, @verant, @bearb, @termin, @erinnerung, @lieg, @objekttyp, @schlagwort, @uid " &
                "from t_umw_items where berid = 130 and catalogidref = @cat returning autoid",
                P(ds, "@cat", catId, "@og", ogrpId, "@ug", ugrpId, "@nr", CStr(item.Nr), "@paragraph", item.Paragraph, "@relevant", item.RelevanteVerpflichtung,
                  "@wie", item.VerpflichtungWie, "@vbem", item.Verantwortungsbemerkung, "@verant", PnrList(item.Verantwortung), "@bearb", PnrList(item.Bearbeiter),
                  "@termin", X8(item.Termin), "@erinnerung", X8(item.Erinnerung), "@lieg", If(lieg, ""), "@objekttyp", If(item.Objekttyp, ""),
                  "@schlagwort", item.Schlagwort, "@uid", CurrentUserId())))
            item.Id = id
            item.DbId = id
            item.CatalogId = catId
            item.OGroupId = ogrpId
            item.UGroupId = ugrpId
            Return id
        End Function

        ''' <summary>Writes the edited fields of a definition item (site and object type assignments are written by their dialog).</summary>
        Public Shared Sub UpdateItemRights(ByVal item As CatalogItemRightsRef, ByVal ds As TORTERIODataSource)
            ds.ExcecuteNonQuery("update t_umw_items set paragraph = @paragraph, relevanteverpflichtung = @relevant, verpflichtungwie = @wie, " &
                                "verantwortungsbemerkung = @vbem, verantwortung = @verant, bearbeiter = @bearb, termin = @termin, erinnerung = @erinnerung, " &
                                "freigegeben = @frei, chuid = @uid, chdat = localtimestamp where autoid = @id",
                                P(ds, "@paragraph", item.Paragraph, "@relevant", item.RelevanteVerpflichtung, "@wie", item.VerpflichtungWie,
                                  "@vbem", item.Verantwortungsbemerkung, "@verant", PnrList(item.Verantwortung), "@bearb", PnrList(item.Bearbeiter),
                                  "@termin", X8(item.Termin), "@erinnerung", X8(item.Erinnerung), "@frei", If(item.Freigegeben, CObj(1), DBNull.Value),
                                  "@uid", CurrentUserId(), "@id", item.DbId))
        End Sub

        ''' <summary>Marks a definition item deleted.</summary>
        Public Shared Sub DeleteItemRight(ByVal item As CatalogItemRightsRef, ByVal liegIdSelected As String, ByVal ds As TORTERIODataSource, ByVal uid As Integer)
            ds.ExcecuteNonQuery("update t_umw_items set status = 'del', chuid = @uid, chdat = localtimestamp where autoid = @id", P(ds, "@uid", uid, "@id", item.DbId))
        End Sub

        ''' <summary>Marks the register items (berid 230) of a definition item deleted.</summary>
        Public Shared Sub DeleteReferences(ByVal catId As Integer, ByVal ogrpId As Integer, ByVal ugrpId As Integer, ByVal itemId As Integer,
                                           ByVal ds As TORTERIODataSource, ByVal uid As Integer)
            ds.ExcecuteNonQuery("update t_umw_items set status = 'del', chuid = @uid, chdat = localtimestamp " &
                                "where berid = 230 and catalogidref = @cat and itemidref = @id and (status is null or status <> 'del')",
                                P(ds, "@uid", uid, "@cat", catId, "@id", itemId))
        End Sub

#End Region

#Region "Register items"

        ''' <summary>Person and acknowledgement filter on the register item r (t_umw_items berid 230).</summary>
        Private Shared Function RegisterItemFilter(ByVal pnr As String, ByVal onlyQuitt As Boolean, ByVal onlyNotQuitt As Boolean) As String
            Dim filter As String = ""
            If Not String.IsNullOrEmpty(pnr) Then filter &= " and (r.verantwortung like '%' || @pnr || '%' or r.bearbeiter like '%' || @pnr || '%')"
            If onlyQuitt Then filter &= " and coalesce(r.quittiert, 0) = 1"
            If onlyNotQuitt Then filter &= " and coalesce(r.quittiert, 0) = 0"
            Return filter
        End Function

        Public Shared Function SelectItemsLieg(ByVal refId As Integer, ByVal insId As Integer, ByVal ds As TORTERIODataSource) As List(Of CatalogItemRightsIns)
            Return SelectItemsLieg(refId, insId, -1, -1, "", False, ds, False, "")
        End Function

        ''' <summary>
        ''' One item per live definition item (of the sub group; -1: all) with its register item in insId; definition items
        ''' not yet in the register come with DbId 0 and the definition's values. A person, acknowledgement or text filter
        ''' keeps only matching register items.
        ''' </summary>
        Public Shared Function SelectItemsLieg(ByVal refId As Integer, ByVal insId As Integer, ByVal ogrpId As Integer, ByVal ugrpId As Integer,
                                               ByVal pnr As String, ByVal onlyQuitt As Boolean, ByVal ds As TORTERIODataSource, ByVal onlyNotQuitt As Boolean,
                                               ByVal textfilter As String) As List(Of CatalogItemRightsIns)
            Dim own As String = "case when r.autoid is null then d.{0} else r.{0} end as {0}"
            Dim sql As String = "select * from (select distinct on (d.autoid) d.autoid, coalesce(r.autoid, 0) as dbid, d.catalogoid, d.cataloguid, d.itemcolor, d.nr, " &
                "d.sortierung, d.paragraph, d.relevanteverpflichtung, d.freigegeben, d.liegid, d.objekttyp, d.schlagwort, " &
                String.Join(", ", {"verpflichtungwie", "verantwortungsbemerkung", "verantwortung", "bearbeiter", "termin", "erinnerung", "fromanlagen"}.Select(Function(c) String.Format(own, c))) &
                ", r.bemerkung, r.durchgefuehrt, r.ueberpruefungabgeschlossen, r.quittiert, " &
                "(select string_agg(q.pnr, ';' order by q.crdat) from t_umw_items_quittiert q where q.itemautoid = r.autoid) as quittiertbearbeiter " &
                "from t_umw_items d left join t_umw_items r on r.berid = 230 and r.catalogid = @ins and r.itemidref = d.autoid and (r.status is null or r.status <> 'del') " &
                "where d.berid = 130 and d.catalogidref = @ref and (d.status is null or d.status <> 'del') and (@og = -1 or d.catalogoid = @og) and (@ug = -1 or d.cataloguid = @ug)"
            Dim filter As String = RegisterItemFilter(pnr, onlyQuitt, onlyNotQuitt)
            If filter <> "" Then sql &= " and r.autoid is not null" & filter
            If Not String.IsNullOrEmpty(textfilter) Then sql &= TextFilterSql.Replace("d.schlagwort", "r.bemerkung")
            sql &= " order by d.autoid, r.autoid) x order by " & String.Format(SortKey, "")
            Dim result As New List(Of CatalogItemRightsIns)
            For Each r As DataRow In ds.RunQuery(sql, P(ds, "@ref", refId, "@ins", insId, "@og", ogrpId, "@ug", ugrpId, "@pnr", If(pnr, ""), "@text", If(textfilter, ""))).Rows
                Dim item As New CatalogItemRightsIns()
                Fill(item, r)
                item.DbId = Int(r, "dbid")
                item.ItemIdRef = item.Id
                item.CatalogIdRef = refId
                item.CatalogId = insId
                item.QuittiertBearbeiter = Text(r, "quittiertbearbeiter")
                result.Add(item)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Stores a register item: updates its row, or (DbId 0) inserts it into the register with the definition item's
        ''' texts, keys and sort order and sets DbId. Person lists are stored as "pnr;pnr;".
        ''' </summary>
        Public Shared Sub UpdateItemRightsLieg(ByVal item As CatalogItemRightsIns, ByVal uid As Integer, ByVal ds As TORTERIODataSource)
            item.Verantwortung = PnrList(item.Verantwortung)
            item.Bearbeiter = PnrList(item.Bearbeiter)
            Dim prm() As DbParameter = P(ds, "@wie", item.VerpflichtungWie, "@vbem", item.Verantwortungsbemerkung, "@verant", item.Verantwortung,
                                         "@bearb", item.Bearbeiter, "@termin", X8(item.Termin), "@erinnerung", X8(item.Erinnerung), "@bemerkung", item.Bemerkung,
                                         "@durch", X8(item.Durchgefuehrt), "@ueber", item.UeberpruefungAbgeschlossen, "@quitt", If(item.Quittiert, 1, 0),
                                         "@uid", uid, "@id", item.DbId, "@ins", item.CatalogId, "@ref", item.CatalogIdRef, "@item", item.ItemIdRef,
                                         "@anlagen", If(item.FromAnlagen, 1, 0))
            If item.DbId > 0 Then
                ds.ExcecuteNonQuery("update t_umw_items set verpflichtungwie = @wie, verantwortungsbemerkung = @vbem, verantwortung = @verant, bearbeiter = @bearb, " &
                                    "termin = @termin, erinnerung = @erinnerung, bemerkung = @bemerkung, durchgefuehrt = @durch, ueberpruefungabgeschlossen = @ueber, " &
                                    "quittiert = @quitt, chuid = @uid, chdat = localtimestamp where autoid = @id", prm)
            Else
                item.DbId = CInt(ds.GetValue("insert into t_umw_items (berid, catalogid, catalogidref, itemidref, catalogoid, cataloguid, sortierung, nr, paragraph, " &
                    "relevanteverpflichtung, freigegeben, fromanlagen, verpflichtungwie, verantwortungsbemerkung, verantwortung, bearbeiter, termin, erinnerung, " &
                    "bemerkung, durchgefuehrt, ueberpruefungabgeschlossen, quittiert, cruid) " &
                    "select 230, @ins, @ref, d.autoid, d.catalogoid, d.cataloguid, d.sortierung, d.nr, d.paragraph, d.relevanteverpflichtung, d.freigegeben, @anlagen, " &
                    "@wie, @vbem, @verant, @bearb, @termin, @erinnerung, @bemerkung, @durch, @ueber, @quitt, @uid from t_umw_items d where d.autoid = @item returning autoid", prm))
            End If
        End Sub

        ''' <summary>Adds a plant item (row of dbo.spGetUmweltAnlagenItems) to the register insId of the site rkvId.</summary>
        Public Shared Sub InsertAnlagenZuweisung(ByVal ds As TORTERIODataSource, ByVal row As DataRow, ByVal insId As Integer, ByVal uid As Integer, ByVal rkvId As String)
            ds.ExcecuteNonQuery("insert into t_umw_items (berid, catalogid, catalogidref, itemidref, catalogoid, cataloguid, sortierung, nr, paragraph, " &
                "relevanteverpflichtung, verpflichtungwie, verantwortungsbemerkung, verantwortung, bearbeiter, termin, erinnerung, freigegeben, fromanlagen, liegid, cruid) " &
                "values (230, @ins, @ref, @item, @og, @ug, @sort, @nr, @paragraph, @relevant, @wie, @vbem, @verant, @bearb, @termin, @erinnerung, @frei, 1, @lieg, @uid)",
                P(ds, "@ins", insId, "@ref", row("catalogid"), "@item", row("itemid"), "@og", row("catalogoid"), "@ug", row("cataloguid"), "@sort", row("sortierung"),
                  "@nr", row("nr"), "@paragraph", row("paragraph"), "@relevant", row("relevanteverpflichtung"), "@wie", row("verpflichtungwie"),
                  "@vbem", row("verantwortungsbemerkung"), "@verant", row("verantwortung"), "@bearb", row("bearbeiter"), "@termin", row("termin"),
                  "@erinnerung", row("erinnerung"), "@frei", row("freigegeben"), "@lieg", rkvId, "@uid", uid))
        End Sub

        ''' <summary>Acknowledgements of the register items of a definition: itemautoid, pnr, ident, dstnrzk, crdat.</summary>
        Public Shared Function GetDtPnrQuittiert(ByVal ds As TORTERIODataSource, ByVal catId As Integer) As DataTable
            Return ds.RunQuery("select q.itemautoid, q.pnr, coalesce(p.ident, q.pnr) as ident, p.dstnrzk, q.crdat from t_umw_items_quittiert q " &
                               "join t_umw_items i on i.autoid = q.itemautoid left join t_fms_person p on p.pnr = q.pnr " &
                               "where i.berid = 230 and i.catalogidref = @cat order by q.itemautoid, q.crdat", P(ds, "@cat", catId))
        End Function

        ''' <summary>Persons named as responsible or editor in the register's items: IDENT, PNR.</summary>
        Public Shared Function SelectBearbeiterFromREG(ByVal insId As Integer, ByVal ds As TORTERIODataSource, ByVal rkvId As String, ByVal refId As Integer) As DataTable
            Return ds.RunQuery("select distinct coalesce(p.ident, s.pnr) as ""IDENT"", s.pnr as ""PNR"" from t_umw_items i " &
                               "cross join lateral dbo.spSplitString(coalesce(i.verantwortung, '') || ';' || coalesce(i.bearbeiter, ''), ';') s " &
                               "left join t_fms_person p on p.pnr = s.pnr where i.berid = 230 and i.catalogid = @ins and (i.status is null or i.status <> 'del') " &
                               "order by 1", P(ds, "@ins", insId))
        End Function

#End Region

    End Class
End Namespace
