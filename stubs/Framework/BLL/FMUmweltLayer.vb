' Stand-in for the host's business layer TORTERIO.BLL.FMUmweltLayer: the measure catalogues of the sites
' (t_umw_definitionen berid 2, their groups t_umw_gruppen berid 3, their items t_umw_items berid 4), their
' documents and the SQL log (t_log_sql). Deleting sets status 'del'; the items of a group are numbered 1..n.
Imports System.Data.Common
Imports TORTERIO.BLL.Uwm
Imports TORTERIO.RKVView
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    Public Class FMUmweltLayer
        ''' <summary>The document category of the catalogues (FDoc).</summary>
        Public Const DocCategoryCatalog As Integer = 801

        Private Const Live As String = "(status is null or status <> 'del')"
        Private Const NrOrder As String = "case when nr ~ '^[0-9]+$' then nr::integer end, autoid"
        Private Const ItemColumns As String = "kriterium, massnahmen, massnahmenjahr, massnahmenfrei, messkriterium, verantwortungsbemerkung, " &
            "verantwortung, terminbemerkung, termin, erinnerung, vorkommnisse, durchgefuehrt"

        Private Shared ReadOnly Property UserId As Integer
            Get
                Return DRARALIOSecurityProvider.CurrentUser.ID
            End Get
        End Property

        ' ---------------------------------------------------------------------------------------------
        ' Catalogues
        ' ---------------------------------------------------------------------------------------------

        ''' <summary>One catalogue: IDN, IDT (site), Name, Public, Description, Administrators, Responsibles, Footer and
        ''' INFO (&lt;Catalog&gt;&lt;Responsibles&gt;…&lt;/Responsibles&gt;&lt;/Catalog&gt;).</summary>
        Public Shared Function SelectCatalog(ByVal catalogId As Integer, ByVal ds As TORTERIODataSource) As DataRow
            Return ds.GetFirstRow("select autoid as ""IDN"", liegid as ""IDT"", coalesce(name, '') as ""Name"", coalesce(oeffentlich, 0) <> 0 as ""Public"", " &
                                  "coalesce(beschreibung, '') as ""Description"", coalesce(administrators, '') as ""Administrators"", " &
                                  "coalesce(responsibles, '') as ""Responsibles"", coalesce(footers, '') as ""Footer"", " &
                                  "xmlelement(name ""Catalog"", xmlelement(name ""Responsibles"", responsibles))::text as ""INFO"" " &
                                  "from t_umw_definitionen where berid = 2 and autoid = @id", P(ds, "@id", catalogId))
        End Function

        ''' <summary>The live catalogues of a site, by name.</summary>
        Public Shared Function SelectCatalogs(ByVal idt As String, ByVal ds As TORTERIODataSource) As DataTable
            Return ds.RunQuery("select autoid as ""IDN"", liegid as ""IDT"", coalesce(name, '') as ""Name"", coalesce(oeffentlich, 0) <> 0 as ""Public"", " &
                               "coalesce(beschreibung, '') as ""Description"", coalesce(administrators, '') as ""Administrators"", " &
                               "coalesce(responsibles, '') as ""Responsibles"" " &
                               "from t_umw_definitionen where berid = 2 and liegid = @idt and " & Live & " order by name, autoid", P(ds, "@idt", idt))
        End Function

        Public Shared Sub UpdateCatalog(ByVal id As Integer, ByVal name As String, ByVal description As String, ByVal [public] As Boolean,
                                        ByVal responsibles As String, ByVal administrators As String, ByVal footer As String, ByVal ds As TORTERIODataSource)
            ds.ExcecuteNonQuery("update t_umw_definitionen set name = @name, beschreibung = @descr, oeffentlich = @pub, responsibles = @resp, " &
                                "administrators = @admins, footers = @footer, chuid = @uid, chdat = localtimestamp where berid = 2 and autoid = @id",
                                P(ds, "@name", name, "@descr", description, "@pub", If([public], 1, 0), "@resp", responsibles,
                                  "@admins", administrators, "@footer", footer, "@uid", UserId, "@id", id))
        End Sub

        ''' <summary>Copies a catalogue with its live groups and items under a new name (same site); returns the new id.</summary>
        Public Shared Function CopyCatalog(ByVal catalogId As Integer, ByVal newName As String, ByVal ds As TORTERIODataSource) As Integer
            ds.BeginTransaction()
            Try
                Dim newId As Integer = CInt(ds.GetValue(
                    "insert into t_umw_definitionen (berid, name, beschreibung, sortierung, liegid, oeffentlich, responsibles, administrators, footers, cruid) " &
                    "select berid, @name, beschreibung, sortierung, liegid, oeffentlich, responsibles, administrators, footers, @uid " &
                    "from t_umw_definitionen where berid = 2 and autoid = @id returning autoid", P(ds, "@name", newName, "@uid", UserId, "@id", catalogId)))
                For Each grp As DataRow In ds.RunQuery("select autoid from t_umw_gruppen where berid = 3 and catalogid = @id and " & Live & " order by autoid",
                                                        P(ds, "@id", catalogId)).Rows
                    Dim newGroupId As Integer = CInt(ds.GetValue(
                        "insert into t_umw_gruppen (berid, catalogid, name, sortierung, cruid) select 3, @cat, name, sortierung, @uid " &
                        "from t_umw_gruppen where autoid = @grp returning autoid", P(ds, "@cat", newId, "@uid", UserId, "@grp", grp("autoid"))))
                    ' The acknowledgements stay with the old items, so the copies start not done.
                    ds.ExcecuteNonQuery(
                        "insert into t_umw_items (berid, catalogid, catalogoid, nr, sortierung, itemcolor, cruid, " & ItemColumns & ") " &
                        "select 4, @cat, @newgrp, nr, sortierung, itemcolor, @uid, " & ItemColumns.Replace("durchgefuehrt", "''") & " from t_umw_items " &
                        "where berid = 4 and catalogid = @old and catalogoid = @grp and " & Live & " order by " & NrOrder,
                        P(ds, "@cat", newId, "@newgrp", newGroupId, "@uid", UserId, "@old", catalogId, "@grp", grp("autoid")))
                Next
                ds.CommitTransaction()
                Return newId
            Catch
                ds.RollbackTransaction()
                Throw
            End Try
        End Function

        ' ---------------------------------------------------------------------------------------------
        ' Groups
        ' ---------------------------------------------------------------------------------------------

        ''' <summary>The live groups of a catalogue in their order: IDN, OGroup.</summary>
        Public Shared Function SelectCatalogOGroups(ByVal catalogId As Integer, ByVal ds As TORTERIODataSource) As DataTable
            Return ds.RunQuery("select autoid as ""IDN"", coalesce(name, '') as ""OGroup"" from t_umw_gruppen where berid = 3 and catalogid = @id and " & Live &
                               " order by case when sortierung ~ '^[0-9]+$' then sortierung::integer end, autoid", P(ds, "@id", catalogId))
        End Function

        Public Shared Function SelectCatalogOGroup(ByVal catalogId As Integer, ByVal groupId As Integer, ByVal ds As TORTERIODataSource) As CatalogGroup
            Dim row As DataRow = ds.GetFirstRow("select autoid, catalogid, coalesce(name, '') as name from t_umw_gruppen where berid = 3 and catalogid = @cat and autoid = @id and " & Live,
                                                P(ds, "@cat", catalogId, "@id", groupId))
            If row Is Nothing Then Return Nothing
            Return New CatalogGroup(CInt(row("autoid")), CInt(row("catalogid")), CStr(row("name")))
        End Function

        ''' <summary>Adds a group at the end of the catalogue; returns its id.</summary>
        Public Shared Function InsertCatalogOGroup(ByVal catalogId As Integer, ByVal name As String, ByVal ds As TORTERIODataSource) As Integer
            Return CInt(ds.GetValue(
                "insert into t_umw_gruppen (berid, catalogid, name, sortierung, cruid) values (3, @cat, @name, " &
                "(select (coalesce(max(case when sortierung ~ '^[0-9]+$' then sortierung::integer end), 0) + 1)::text from t_umw_gruppen where berid = 3 and catalogid = @cat), @uid) " &
                "returning autoid", P(ds, "@cat", catalogId, "@name", name, "@uid", UserId)))
        End Function

        Public Shared Sub UpdateCatalogGroup(ByVal group As CatalogGroup, ByVal ds As TORTERIODataSource)
            ds.ExcecuteNonQuery("update t_umw_gruppen set name = @name, chuid = @uid, chdat = localtimestamp where berid = 3 and autoid = @id",
                                P(ds, "@name", group.Name, "@uid", UserId, "@id", group.Id))
        End Sub

        ''' <summary>Deletes a group with all its items.</summary>
        Public Shared Sub DeleteOGroup(ByVal catalogId As Integer, ByVal groupId As Integer, ByVal ds As TORTERIODataSource, ByVal userId As Integer)
            ds.BeginTransaction()
            Try
                ds.ExcecuteNonQuery("update t_umw_items set status = 'del', chuid = @uid, chdat = localtimestamp where berid = 4 and catalogid = @cat and catalogoid = @grp and " & Live,
                                    P(ds, "@uid", userId, "@cat", catalogId, "@grp", groupId))
                ds.ExcecuteNonQuery("update t_umw_gruppen set status = 'del', chuid = @uid, chdat = localtimestamp where berid = 3 and catalogid = @cat and autoid = @grp",
                                    P(ds, "@uid", userId, "@cat", catalogId, "@grp", groupId))
                ds.CommitTransaction()
            Catch
                ds.RollbackTransaction()
                Throw
            End Try
        End Sub

        ' ---------------------------------------------------------------------------------------------
        ' Items
        ' ---------------------------------------------------------------------------------------------

        Private Shared Function ItemSelect(ByVal where As String) As String
            Return "select autoid, catalogid, catalogoid, nr, quittiert, " & ItemColumns & ", " &
                   "(select string_agg(q.pnr, ';' order by q.crdat) from t_umw_items_quittiert q where q.itemautoid = t_umw_items.autoid) as quittiertvon " &
                   "from t_umw_items where berid = 4 and " & where
        End Function

        ''' <summary>The live items of a group, by Nr; never Nothing.</summary>
        Public Shared Function SelectItems(ByVal catalogId As Integer, ByVal groupId As Integer, ByVal ds As TORTERIODataSource) As List(Of CatalogItem)
            Dim items As New List(Of CatalogItem)
            For Each row As DataRow In ds.RunQuery(ItemSelect("catalogid = @cat and catalogoid = @grp and " & Live & " order by " & NrOrder),
                                                   P(ds, "@cat", catalogId, "@grp", groupId)).Rows
                items.Add(New CatalogItem(row))
            Next
            Return items
        End Function

        Public Shared Function SelectItem(ByVal catalogId As Integer, ByVal groupId As Integer, ByVal itemId As Integer, ByVal ds As TORTERIODataSource) As CatalogItem
            Dim row As DataRow = ds.GetFirstRow(ItemSelect("catalogid = @cat and catalogoid = @grp and autoid = @id"), P(ds, "@cat", catalogId, "@grp", groupId, "@id", itemId))
            If row Is Nothing Then Return Nothing
            Return New CatalogItem(row)
        End Function

        ''' <summary>The Nr a new item of the group gets: one after the highest.</summary>
        Public Shared Function GetNextItemNumber(ByVal catalogId As Integer, ByVal groupId As Integer, ByVal ds As TORTERIODataSource) As Integer
            Return CInt(ds.GetValue("select coalesce(max(case when nr ~ '^[0-9]+$' then nr::integer end), 0) + 1 from t_umw_items " &
                                    "where berid = 4 and catalogid = @cat and catalogoid = @grp and " & Live, P(ds, "@cat", catalogId, "@grp", groupId)))
        End Function

        ''' <summary>Stores a new item in the group; returns its id.</summary>
        Public Shared Function InsertItem(ByVal catalogId As Integer, ByVal groupId As Integer, ByVal item As CatalogItem, ByVal ds As TORTERIODataSource) As Integer
            Dim values As New List(Of Object)(New Object() {"@cat", catalogId, "@grp", groupId, "@nr", CStr(item.Nr), "@uid", UserId})
            values.AddRange(ItemValues(item))
            Return CInt(ds.GetValue("insert into t_umw_items (berid, catalogid, catalogoid, nr, sortierung, cruid, " & ItemColumns & ") " &
                                    "values (4, @cat, @grp, @nr, @nr, @uid, " & ItemParameters() & ") returning autoid", P(ds, values.ToArray())))
        End Function

        Public Shared Sub UpdateItem(ByVal item As CatalogItem, ByVal ds As TORTERIODataSource)
            Dim sets As New List(Of String)
            For Each column As String In ItemColumns.Split(","c)
                sets.Add(column.Trim() & " = @" & column.Trim())
            Next
            Dim values As New List(Of Object)(New Object() {"@uid", UserId, "@id", item.Id})
            values.AddRange(ItemValues(item))
            ds.ExcecuteNonQuery("update t_umw_items set " & String.Join(", ", sets) & ", chuid = @uid, chdat = localtimestamp where berid = 4 and autoid = @id",
                                P(ds, values.ToArray()))
        End Sub

        ''' <summary>Deletes an item and closes the gap in its group's numbering.</summary>
        Public Shared Sub DeleteItem(ByVal item As CatalogItem, ByVal ds As TORTERIODataSource, ByVal userId As Integer)
            ds.BeginTransaction()
            Try
                ds.ExcecuteNonQuery("update t_umw_items set status = 'del', chuid = @uid, chdat = localtimestamp where berid = 4 and autoid = @id",
                                    P(ds, "@uid", userId, "@id", item.Id))
                Renumber(item.CatalogId, item.CatalogGroupId, ds)
                ds.CommitTransaction()
            Catch
                ds.RollbackTransaction()
                Throw
            End Try
        End Sub

        ''' <summary>Copies an item to the end of another group (its acknowledgements and documents with it);
        ''' with deleteSource the source item is deleted and its documents move. Both groups stay numbered 1..n.</summary>
        Public Shared Sub TransferItem(ByVal srcCatalogId As Integer, ByVal srcGroupId As Integer, ByVal srcItemId As Integer,
                                       ByVal dstCatalogId As Integer, ByVal dstGroupId As Integer, ByVal deleteSource As Boolean,
                                       ByVal idt As String, ByVal ds As TORTERIODataSource, ByVal userId As Integer)
            Dim source As CatalogItem = SelectItem(srcCatalogId, srcGroupId, srcItemId, ds)
            If source Is Nothing Then Throw New InvalidOperationException("Der Eintrag " & srcItemId & " ist nicht mehr vorhanden.")
            If SelectCatalogOGroup(dstCatalogId, dstGroupId, ds) Is Nothing Then Throw New InvalidOperationException("Bitte wählen Sie eine Gruppe des Zielkatalogs.")
            ds.BeginTransaction()
            Try
                Dim nr As Integer = GetNextItemNumber(dstCatalogId, dstGroupId, ds)
                Dim newId As Integer = CInt(ds.GetValue(
                    "insert into t_umw_items (berid, catalogid, catalogoid, nr, sortierung, quittiert, itemcolor, cruid, " & ItemColumns & ") " &
                    "select 4, @cat, @grp, @nr, @nr, quittiert, itemcolor, @uid, " & ItemColumns & " from t_umw_items where autoid = @id returning autoid",
                    P(ds, "@cat", dstCatalogId, "@grp", dstGroupId, "@nr", CStr(nr), "@uid", userId, "@id", srcItemId)))
                ds.ExcecuteNonQuery("insert into t_umw_items_quittiert (itemautoid, pnr, cruid, crdat) select @new, pnr, cruid, crdat from t_umw_items_quittiert where itemautoid = @id",
                                    P(ds, "@new", newId, "@id", srcItemId))

                Dim oldKey As String = GetItemDocRKVId(idt, source)
                Dim newKey As String = GetItemDocRKVId(idt, SelectItem(dstCatalogId, dstGroupId, newId, ds))
                If deleteSource Then
                    ds.ExcecuteNonQuery("update t_dokumente set schluessel = @new where kategorie = @cat and schluessel = @old",
                                        P(ds, "@new", newKey, "@cat", DocCategoryCatalog, "@old", oldKey))
                    ds.ExcecuteNonQuery("update t_umw_items set status = 'del', chuid = @uid, chdat = localtimestamp where autoid = @id", P(ds, "@uid", userId, "@id", srcItemId))
                    Renumber(srcCatalogId, srcGroupId, ds)
                Else
                    ds.ExcecuteNonQuery("insert into t_dokumente (kategorie, schluessel, dateiname, inhalt, cruid) " &
                                        "select kategorie, @new, dateiname, inhalt, @uid from t_dokumente where kategorie = @cat and schluessel = @old order by autoid",
                                        P(ds, "@new", newKey, "@uid", userId, "@cat", DocCategoryCatalog, "@old", oldKey))
                End If
                ds.CommitTransaction()
            Catch
                ds.RollbackTransaction()
                Throw
            End Try
        End Sub

        Private Shared Sub Renumber(ByVal catalogId As Integer, ByVal groupId As Integer, ByVal ds As TORTERIODataSource)
            ds.ExcecuteNonQuery("update t_umw_items i set nr = r.n::text, sortierung = r.n::text " &
                                "from (select autoid, row_number() over (order by " & NrOrder & ") as n from t_umw_items " &
                                "where berid = 4 and catalogid = @cat and catalogoid = @grp and " & Live & ") r " &
                                "where i.autoid = r.autoid and i.nr is distinct from r.n::text", P(ds, "@cat", catalogId, "@grp", groupId))
        End Sub

        Private Shared Function ItemParameters() As String
            Return String.Join(", ", ItemColumns.Split(","c).Select(Function(c) "@" & c.Trim()))
        End Function

        Private Shared Function ItemValues(ByVal item As CatalogItem) As Object()
            Return New Object() {
                "@kriterium", item.Kriterium, "@massnahmen", item.Massnahmen, "@massnahmenjahr", item.MassnahmenJahr,
                "@massnahmenfrei", item.Massnahmenfrei, "@messkriterium", item.Messkriterium, "@verantwortungsbemerkung", item.Verantwortungsbemerkung,
                "@verantwortung", item.Verantwortung, "@terminbemerkung", item.Terminbemerkung, "@termin", CatalogItem.FormatDate(item.Termin),
                "@erinnerung", CatalogItem.FormatDate(item.Erinnerung), "@vorkommnisse", item.Vorkommnisse,
                "@durchgefuehrt", CatalogItem.FormatDate(item.Durchgefuehrt)}
        End Function

        ''' <summary>True if reminder and deadline are both set or both empty.</summary>
        Public Shared Function DatuemerPruefen(ByVal erinnerung As Date?, ByVal termin As Date?) As Boolean
            Return erinnerung.HasValue = termin.HasValue
        End Function

        ''' <summary>The distinct non-empty values (with allowEmpty also the empty one) of an item field, sorted, in the
        ''' column named alias. The field is the last step of the path (CatalogItem/Kriterium -> kriterium) among the
        ''' items of kind berId.</summary>
        Public Shared Function SelectDistinctField(ByVal berId As Integer, ByVal xpath As String, ByVal sqlType As String, ByVal [alias] As String,
                                                   ByVal skipEmpty As Boolean, ByVal ds As TORTERIODataSource) As DataTable
            Dim column As String = xpath.Substring(xpath.LastIndexOf("/"c) + 1).ToLowerInvariant()
            If ds.GetValue("select count(*) from information_schema.columns where table_name = 't_umw_items' and column_name = @col", P(ds, "@col", column)).ToString() = "0" OrElse
               Not Text.RegularExpressions.Regex.IsMatch(sqlType, "^\w+(\(\d+\))?$") Then
                Throw New ArgumentException("Unbekanntes Feld " & xpath & " (" & sqlType & ")")
            End If
            Dim sql As String = "select distinct cast(" & column & " as " & sqlType.Replace("nvarchar", "varchar") & ") as """ & [alias].Replace("""", "") & """ " &
                                "from t_umw_items where berid = @berid and " & Live
            If skipEmpty Then sql &= " and coalesce(" & column & ", '') <> ''"
            Return ds.RunQuery(sql & " order by 1", P(ds, "@berid", berId))
        End Function

        ' ---------------------------------------------------------------------------------------------
        ' Documents and log
        ' ---------------------------------------------------------------------------------------------

        ''' <summary>Makes sure the document category of the catalogues exists.</summary>
        Public Shared Sub AddDocCategories(ByVal ds As TORTERIODataSource)
            ds.ExcecuteNonQuery("insert into t_doc_kategorien (kategorie, name, sortierung) select @cat, 'Katalog', 1 " &
                                "where not exists (select 1 from t_doc_kategorien where kategorie = @cat)", P(ds, "@cat", DocCategoryCatalog))
        End Sub

        ''' <summary>The document key of an item: site-C&lt;catalogue&gt;-COG&lt;group&gt;-ID&lt;item&gt; (the catalogue's own key is site-C&lt;catalogue&gt;).</summary>
        Public Shared Function GetItemDocRKVId(ByVal idt As String, ByVal item As CatalogItem) As String
            Return idt & "-C" & item.CatalogId & "-COG" & item.CatalogGroupId & "-ID" & item.Id
        End Function

        ''' <summary>Writes a statement that is about to run into the SQL log.</summary>
        Public Shared Sub InsertLogSQL(ByVal ds As TORTERIODataSource, ByVal modul As String, ByVal bereich As String, ByVal beschreibung As String, ByVal sql As String)
            ds.ExcecuteNonQuery("insert into t_log_sql (modul, bereich, beschreibung, sqltext, cruid) values (@modul, @bereich, @beschr, @sql, @uid)",
                                P(ds, "@modul", modul, "@bereich", bereich, "@beschr", beschreibung, "@sql", sql, "@uid", UserId))
        End Sub
    End Class
End Namespace
