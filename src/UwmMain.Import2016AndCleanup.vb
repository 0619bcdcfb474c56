' Maintenance menu handlers that copy, repair and restart data in the t_umw_* tables through the
' shared m_datasource. One handler builds a new berid 200 header per existing property header,
' fills it with berid 230 items copied from berid 130 template items, and then passes each entry
' from FMUmweltRechtsregisterLayer.SelectItemsLieg to UpdateItemRightsLieg. Three handlers change
' T_UMW_ITEMS_QUITTIERT: they add acknowledgements for one pnr, collapse duplicates, and remove
' acknowledgements whose pnr is no longer in the item's bearbeiter list. One handler sets matching
' process rows to statusnum 200 and creates new Termin events; both steps find a process through
' the same "-C<header autoid>-COG" text in the ZUID. Every handler that writes asks for Yes/No
' confirmation first and reports exceptions in its catch.
Imports System.Windows.Forms
Imports TORTERIO
Imports TORTERIO.XMLStructure
Imports TORTERIO.BLL
Imports TORTERIO.BLL.PM.Parameters

Imports TORTERIO.PM.Runtime.ClientInterface

Imports TORTERIO.PlugInLib

Partial Public Class UwmMain
    ''' <summary>
    ''' For each berid 200 header of the old catalog, inserts a new header under newCatalogidref and
    ''' fills it with berid 230 items built from the new catalog's berid 130 templates.
    ''' Responsibility and editor values are merged from the old property's items that have the same
    ''' sortierung.
    ''' </summary>
    Private Sub cmnuImportRechtsregister2016_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuImportRechtsregister2016.Click
        Try
            Dim sql As String = ""

            If MsgBox("Wollen Sie den Import starten", MsgBoxStyle.YesNo) = vbYes Then
                ' newCatalogidref has two roles: it is the catalogidref of every new header, and
                ' it is the catalog whose berid 130 template items are read below.
                Dim newCatalogidref As Integer = 1291
                Dim groupid As Integer = 1273
                sql = "select * from t_umw_gruppen where  autoid=" & groupid
                Dim headergroups As DataTable = m_datasource.RunQuery(sql)

                sql = "select * from t_umw_gruppen where ogrpid=" & groupid
                ' headergroups holds the group whose autoid is groupid, and itemgroups holds its
                ' children found through ogrpid. Every item group is paired with every header
                ' group in the loops below.
                Dim itemgroups As DataTable = m_datasource.RunQuery(sql)

                Dim oldcatalogid As Integer = 1124

                'alle Liegenschaften
                sql = "select * from t_umw_definitionen where status is null and berid=200 and  catalogidref = " & oldcatalogid
                Dim alter_Rechtsregister_catalogorg As DataTable = m_datasource.RunQuery(sql)

                ' Each old header row produces exactly one new header. Its own autoid is still
                ' used later to find the old items whose values are carried over.
                For Each liegenschaftRecht As DataRow In alter_Rechtsregister_catalogorg.Rows

                    'neuer katalog headerdaten
                    Dim headerInsert As New InsertUpateManager(m_datasource, "T_umw_definitionen")
                    headerInsert.AddDataParameter("berid", 200)
                    headerInsert.AddDataParameter("name", "Allg. ABFALL-Rechtsregister - 2016 ")
                    headerInsert.AddDataParameter("beschreibung", "Abfall-Rechtsregister - 2016")
                    headerInsert.AddDataParameter("catalogidref", newCatalogidref)
                    headerInsert.AddDataParameter("sortierung", liegenschaftRecht.Item("sortierung"))
                    headerInsert.AddDataParameter("liegid", liegenschaftRecht.Item("liegid"))
                    headerInsert.AddDataParameter("oeffentlich", liegenschaftRecht.Item("oeffentlich"))
                    headerInsert.AddDataParameter("responsibles", liegenschaftRecht.Item("responsibles"))
                    headerInsert.AddDataParameter("administrators", liegenschaftRecht.Item("administrators"))
                    headerInsert.AddDataParameter("footers", liegenschaftRecht.Item("footers"))
                    headerInsert.AddDataParameter("lastcheck", "01.01.2016")
                    headerInsert.AddDataParameter("nextcheck", "31.12.2016")
                    headerInsert.AddDataParameter("cruid", LROOESecurityProvider.CurrentUser.ID)
                    headerInsert.AddDataParameter("crdat", Now)
                    headerInsert.PerformInsert()

                    'Katalogid ermitteln
                    Dim catalogid As Integer
                    ' The highest autoid, read right after the insert, is taken as the id of the
                    ' header just created. All items below are attached to it through catalogid.
                    sql = "select max(autoid) as newcatid from t_umw_definitionen"
                    Dim lastInserted As DataTable = m_datasource.RunQuery(sql)
                    catalogid = lastInserted.Rows(0).Item("newcatid")


                    For Each catogroup As DataRow In headergroups.Rows

                        For Each groupBasedefinition As DataRow In itemgroups.Rows
                            '130 ist der Originaldatensatz (für Dropdownlisten) 
                            'gleiche CatalogIDRef nur  unterschiedliche Type
                            sql = "select * from t_umw_items where berid=130 and catalogid=" & newCatalogidref & vbNewLine
                            ' Selects the templates of one header group and item group pair. Each
                            ' template found becomes one new berid 230 item whose itemidref points
                            ' back to it.
                            sql &= "and catalogOid=" & catogroup.Item("autoid") & " and cataloguid= " & groupBasedefinition.Item("autoid")
                            Dim GroupsItemsAlt As DataTable = m_datasource.RunQuery(sql)

                            For Each itemAlt As DataRow In GroupsItemsAlt.Rows
                                'insert in t_umw_items
                                Dim itemsInsert As New InsertUpateManager(m_datasource, "t_umw_items")
                                itemsInsert.AddDataParameter("catalogid", catalogid)
                                itemsInsert.AddDataParameter("catalogOid", catogroup.Item("autoid"))
                                itemsInsert.AddDataParameter("catalogUID", groupBasedefinition.Item("autoid"))
                                itemsInsert.AddDataParameter("berid", 230)
                                itemsInsert.AddDataParameter("liegid", itemAlt.Item("liegid"))
                                itemsInsert.AddDataParameter("sortierung", itemAlt.Item("sortierung"))
                                itemsInsert.AddDataParameter("itemidref", itemAlt.Item("autoid"))
                                itemsInsert.AddDataParameter("catalogidref", newCatalogidref)
                                itemsInsert.AddDataParameter("paragraph", itemAlt.Item("paragraph"))
                                itemsInsert.AddDataParameter("relevanteVerpflichtung", itemAlt.Item("relevanteVerpflichtung"))
                                itemsInsert.AddDataParameter("nr", itemAlt.Item("nr"))
                                itemsInsert.AddDataParameter("verpflichtungWie", itemAlt.Item("verpflichtungWie"))
                                itemsInsert.AddDataParameter("verantwortungsbemerkung", itemAlt.Item("verantwortungsbemerkung"))

                                'auch bemerkungen ermitteln
                                sql = "select * from t_umw_items where berid=230 and catalogid=" & liegenschaftRecht.Item("autoid") & " and sortierung=@sortierung"
                                Dim propertyItems As DataTable = m_datasource.RunQuery(sql, {m_datasource.GetNewParameter("@sortierung", itemAlt.Item("sortierung").ToString)})
                                Dim termin As String = "20161130"
                                Dim erinnerung As String = "20160930"
                                Dim verantwortung As String = ""
                                Dim bearbeiter As String = ""
                                ' Keeps the first non-empty value that contains neither excluded
                                ' substring, and later rows do not overwrite it. Example: with
                                ' rows whose verantwortung is "", then one containing "0333557",
                                ' then "X;", verantwortung ends as "X;".
                                For Each iL As DataRow In propertyItems.Rows
                                    If verantwortung = String.Empty AndAlso iL.Item("verantwortung").ToString <> String.Empty _
                                        AndAlso Not iL.Item("verantwortung").ToString.Contains("0480819") _
                                        AndAlso Not iL.Item("verantwortung").ToString.Contains("0333557") Then
                                        verantwortung = iL.Item("Verantwortung")

                                    End If
                                    If bearbeiter = String.Empty AndAlso iL.Item("bearbeiter").ToString <> String.Empty _
                                        AndAlso Not iL.Item("bearbeiter").ToString.Contains("0480819") _
                                        AndAlso Not iL.Item("bearbeiter").ToString.Contains("0333557") Then
                                        bearbeiter = iL.Item("bearbeiter")

                                    End If

                                Next
                                ' Only templates whose verantwortungsbemerkung contains
                                ' "Dienststelle" get the old property's values. They are appended
                                ' with no separator added, so template "A;" plus found "X;" gives
                                ' "A;X;". Other templates keep their own verantwortung and
                                ' bearbeiter unchanged.
                                If itemAlt.Item("verantwortungsbemerkung").ToString.Contains("Dienststelle") Then
                                    If itemAlt.Item("verantwortung").ToString <> String.Empty Then
                                        itemsInsert.AddDataParameter("verantwortung", itemAlt.Item("Verantwortung") & verantwortung)
                                    Else
                                        itemsInsert.AddDataParameter("verantwortung", verantwortung)
                                    End If
                                    If itemAlt.Item("Bearbeiter").ToString <> String.Empty Then
                                        itemsInsert.AddDataParameter("bearbeiter", itemAlt.Item("Bearbeiter") & bearbeiter)
                                    Else
                                        itemsInsert.AddDataParameter("bearbeiter", bearbeiter)
                                    End If
                                Else
                                    itemsInsert.AddDataParameter("verantwortung", itemAlt.Item("verantwortung"))
                                    itemsInsert.AddDataParameter("bearbeiter", itemAlt.Item("bearbeiter"))
                                End If

                                ' termin and erinnerung are fixed eight-digit strings. The restart
                                ' handler below creates events only for items whose two values
                                ' have exactly this shape.
                                itemsInsert.AddDataParameter("termin", termin)
                                itemsInsert.AddDataParameter("erinnerung", erinnerung)
                                ' Every copied item gets the same fixed comma-separated objekttyp
                                ' list, whatever the template held.
                                itemsInsert.AddDataParameter("objekttyp", "Agrarbezirksbehörde,Amtsgebäude,Bauhof,Berufsschule,Betriebswerkstätte,Bezirkshauptmannschaft,Bildungszentrum,Denkmäler und Gedenkstätten,Gästehäuser,Güterwegmeisterei,Jugend- u. Kinder-Heim, Jugendherberge,Kfz-Prüfstellen,Krankenanstalt,Kultur - sonstiges,Kunst, Kultur,Landes- u. Sonderausstellungen,Landesgesellschaften,Landesgüter,Landw. Berufs- und Fachschule,Musikschule,Öffentliche Erholungsanlagen,Oö Landesmuseen,Pflege- und Betreuungszentrum,Schulungsliegenschaft,Sonderschulen,Sonstiges,Sportstätten,Straßenmeisterei,Technische Fachschulen,Unbebaute Grundstücke,Wohnhaus")
                                itemsInsert.AddDataParameter("freigegeben", itemAlt.Item("freigegeben"))
                                itemsInsert.PerformInsert()
                            Next

                        Next

                    Next

                    'zuordnung der itemsieder liege korrekt machen
                    sql = "select * from t_umw_items where berid=130 and catalogidref=" & newCatalogidref
                    Dim FMitems As DataTable = m_datasource.RunQuery(sql)
                    ' SelectItemsLieg returns an Object. Nothing skips the update step. Otherwise
                    ' it is iterated as IEnumerable, and an element that is not a
                    ' CatalogItemRightsIns raises an exception that ends in the catch below.
                    Dim lm As Object = FMUmweltRechtsregisterLayer.SelectItemsLieg(newCatalogidref, catalogid, m_datasource)
                    If lm IsNot Nothing Then
                        For Each crightslg As Uwm.CatalogItemRightsIns In CType(lm, IEnumerable)
                            FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(crightslg, m_uid, m_datasource)
                        Next
                    End If
                Next
                ' The message appears only after every old header has been processed.
                MsgBox("durch")
            End If

        Catch ex As Exception
            ' The catch only reports the error. Headers and items inserted before the failure stay
            ' in the tables.
            LogHandler.ShowError(GetType(UwmMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a T_UMW_ITEMS_QUITTIERT row for one fixed pnr on each berid 230 item of catalogIDRef
    ''' 262 whose bearbeiter contains that pnr and which is not yet acknowledged.
    ''' </summary>
    Private Sub cmnuAbschließendeNamen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuAbschließendeNamen.Click
        Try
            If MsgBox("Alle abschließen wo Mustermann als Bearbeiter drinnensteht wo er noch nicht quittiert hat", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                Dim sql As String = ""
                sql &= " select items.*,items.autoid as itemautoid from t_umw_items  items" & vbNewLine
                ' The like pattern matches the pnr only when a semicolon follows it in the
                ' bearbeiter list.
                sql &= " where berid=230  and items.catalogIDRef=262 and bearbeiter like '%1090909;%'" & vbNewLine


                'schauen ob es cat 262 schon in den quittierungen gibt
                sql &= "and (quittiert = 0 or quittiert is null)" & vbNewLine
                ' The NOT IN subquery skips items that already have an acknowledgement for this
                ' pnr, so running the handler again inserts nothing for them.
                sql &= "and items.autoid not in (select itemautoid from T_UMW_ITEMS_QUITTIERT where pnr=@pnr)" & vbNewLine


                ' The pnr appears three times: in the like pattern, in @pnr and in the insert. All
                ' three must stay the same value.
                Dim Aufgaben As DataTable = m_datasource.RunQuery(sql, {m_datasource.GetNewParameter("@pnr", "1090909")})
                For Each Aufgabeabschließen As DataRow In Aufgaben.Rows
                    Dim userinsert As New InsertUpateManager(m_datasource, "T_UMW_ITEMS_QUITTIERT")
                    userinsert.AddDataParameter("pnr", "1090909")
                    ' itemautoid comes from the items.autoid alias in the query. The plain autoid
                    ' column of items.* would hold the same value.
                    userinsert.AddDataParameter("itemautoid", Aufgabeabschließen.Item("itemautoid"))
                    userinsert.AddDataParameter("cruid", LROOESecurityProvider.CurrentUser.ID)
                    userinsert.AddDataParameter("crdat", Now)
                    userinsert.PerformInsert()
                Next
                MsgBox("Abgleich erfolgreich", MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            LogHandler.ShowError(GetType(UwmMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds T_UMW_ITEMS_QUITTIERT so that each combination of itemautoid and pnr appears once.
    ''' It keeps the row with the earliest CRDAT.
    ''' </summary>
    Private Sub cmnuQuittiertBereinigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuQuittiertBereinigen.Click
        Try
            If MsgBox("Wollen Sie wirklich die T_UMW_ITEMS_QUITTIERT Tabelle bereinigen" & vbNewLine _
            & "Es werden alle doppelten Einträge aus der Tabelle entfernt", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                Dim sql As String = "select distinct PNR,ItemAutoID,CRDAT,cruid from T_UMW_ITEMS_QUITTIERT "

                Dim it As DataTable = m_datasource.RunQuery(sql)


                'unique daten ermitteln
                sql = ""
                sql &= "select distinct PNR,ItemAutoID,CRDAT,CRUID  from T_UMW_ITEMS_QUITTIERT " & vbNewLine
                ' The order by places the earliest CRDAT first within each item and pnr. Because
                ' the dictionary keeps the first row per key, that row is the one that survives.
                sql &= "order by ItemAutoID,pnr,CRDAT " & vbNewLine

                'jetzt in eine auflistn speichern
                Dim ilist As Dictionary(Of String, DataRow) = New Dictionary(Of String, DataRow)

                Dim ili As DataTable = m_datasource.RunQuery(sql)

                For Each r As DataRow In ili.Rows

                    ' Example: item 5 acknowledged by pnr 7 at t1 and again at t2 later gives the
                    ' key "5-7" twice. Only the t1 row enters ilist.
                    If Not ilist.ContainsKey(r.Item("itemautoid") & "-" & r.Item("pnr")) Then
                        ilist.Add(r.Item("itemautoid") & "-" & r.Item("pnr"), r)
                    End If


                Next

                'anschließend leeren
                sql = "delete from T_UMW_ITEMS_QUITTIERT"
                ' Every row is deleted, and then only the rows held in ilist are written back.
                ' ilist must be complete before this line, because afterwards the table no longer
                ' holds the duplicates.
                m_datasource.ExcecuteNonQuery(sql)

                'jetzt alle wieder rreinschreiben  distinct autoid und dann -nr
                For Each r As DataRow In ilist.Values

                    Dim inspg As New InsertUpateManager(m_datasource, "T_UMW_ITEMS_QUITTIERT")
                    ' Only pnr, itemautoid, crdat and cruid are written back, taken from the kept
                    ' row rather than from the current user and time. Any other column gets
                    ' whatever a fresh insert gives it.
                    inspg.AddDataParameter("pnr", r.Item("pnr"))
                    inspg.AddDataParameter("itemautoid", r.Item("itemautoid"))
                    inspg.AddDataParameter("crdat", r.Item("crdat"))
                    inspg.AddDataParameter("cruid", r.Item("cruid"))
                    inspg.PerformInsert()

                Next


                MsgBox("durch")
            End If


        Catch ex As Exception
            LogHandler.ShowError(GetType(UwmMain), "Fehler beim Bereinigen " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes acknowledgements whose pnr no longer appears in the bearbeiter list of their item.
    ''' Each check runs one query per acknowledgement row.
    ''' </summary>
    Private Sub cmnBearbeiterBereinigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnBearbeiterBereinigen.Click
        Try
            If MsgBox("Wollen Sie wirklich alle Bearbeiter aus der T_UMW_ITEMS_QUITTIERT rauslöschen," & vbNewLine & _
                      " die es in der T_UMW_ITEMS nicht mehr als Bearbeiter gibt", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                Dim sql As String = ""

                sql = "select * from t_umw_items_quittiert order by itemautoid"

                Dim bearbeiterquit As DataTable = m_datasource.RunQuery(sql)

                For Each quit As DataRow In bearbeiterquit.Rows

                    'schauen ob itm is
                    sql = "select bearbeiter from t_umw_items where autoid=" & quit.Item("itemautoid")

                    Dim bearbeiterit As DataTable = m_datasource.RunQuery(sql)
                    ' An acknowledgement whose item no longer exists returns zero rows and is left
                    ' untouched.
                    If bearbeiterit.Rows.Count > 0 Then

                        'nur wenn kein bearbeiter
                        If Array.IndexOf(bearbeiterit.Rows(0).Item("bearbeiter").ToString.Split(";"c), quit.Item("pnr").ToString) >= 0 Then
                            'hier passts
                        Else
                            'wennn nicht dann löschen
                            sql = "delete from t_umw_items_quittiert where autoid=" & quit.Item("autoid")

                            ' The delete statement is logged before it runs, so the log records it
                            ' even if the delete then fails.
                            FMUmweltLayer.InsertLogSQL(m_datasource, ProvidedName, "", "quittierung wird korrigiert", sql)
                            m_datasource.ExcecuteNonQuery(sql)

                        End If
                    End If

                Next
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(UwmMain), "Fehler " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Restarts the reminder processes for the items of catalogidref 413. It first sets the running
    ''' process rows of each open header to statusnum 200, then creates a new event for each
    ''' qualifying berid 230 item.
    ''' </summary>
    Private Sub cmnProzesseNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnProzesseNeu.Click
        Try
            ' The inner catch shows the full exception text. The outer catch only receives
            ' exceptions raised inside that inner catch.
            Try
                If MsgBox("wollen Sie die Prozesse für  catalogidref 413 neu starten?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                    'alle Laufenden prozesse stoppen
                    Dim sql = "select * from t_umw_definitionen where catalogidref=413 and status is null"
                    Dim allrows As DataTable = m_datasource.RunQuery(sql)

                    For Each r As DataRow In allrows.Rows

                        sql = ""
                        sql &= "update t_pm_evroot set statusnum=200 " & vbNewLine
                        sql &= "where bereich like 'Umwelt%'" & vbNewLine
                        ' Only rows in an Umwelt area with statusnum below 40 are changed. Rows
                        ' already at 40 or above keep their status.
                        sql &= "and statusnum < 40" & vbNewLine
                        ' The process is found by the "-C<header autoid>-COG" part of the ZUID
                        ' built further down.
                        sql &= "and params.value('(/Termin/ZUIDText)[1]','VARCHAR(max)') like '%-C" & r.Item("autoid") & "-COG%'" & vbNewLine
                        m_datasource.ExcecuteNonQuery(sql)

                    Next


                    'hier die alle Eintragungengn noch mal starten
                    '----------------------geänderte bezirkshaupmannschaft dazu nehmen-------------
                    sql = "select items.*, def.LiegID as lid, itemsdef.RelevanteVerpflichtung as relver from T_UMW_ITEMS as items" & vbNewLine
                    sql &= "left join t_umw_definitionen as def on def.AutoID=items.CatalogID" & vbNewLine
                    sql &= "left join T_UMW_ITEMS as itemsdef on itemsdef.AutoID=items.ItemIDRef and itemsdef.CatalogID=items.CatalogIDRef" & vbNewLine
                    ' The conditions on def and itemsdef in the where clause drop rows where
                    ' either left join found nothing. In effect, only items with both an open
                    ' header and a berid 130 template remain.
                    sql &= "where items.BerID=230 and def.BerID=200 and itemsdef.BerID=130 " & vbNewLine
                    sql &= "and items.Catalogidref=413 and def.status is null" & vbNewLine

                    Dim mlist As DataTable = m_datasource.RunQuery(sql)
                    If mlist IsNot Nothing AndAlso mlist.Rows.Count > 0 Then
                        For Each r As DataRow In mlist.Rows

                            ' In VB Like, each # matches one digit, so both values must be exactly
                            ' eight digits. NULL or empty values become "" and the row is skipped.
                            If r.Item("Erinnerung").ToString Like "########" AndAlso r.Item("Termin").ToString Like "########" Then

                                ' The ZUID text is built as lid-C CatalogID-COG CatalogOID-CUG
                                ' CatalogUID-ID ItemIDRef. Example: 345, 12, 7, 8, 9 give
                                ' "345-C12-COG7-CUG8-ID9", which the pattern '%-C12-COG%' above
                                ' matches. "345-C125-COG…" is not matched, because -COG must
                                ' follow 12 directly.
                                Dim ter1 As New ISH.BLL.PM.Parameters.Termin(String.Empty, "Umweltmanagement Erinnerung", ProvidedNameReg, _
                                                                         "UwmErinnerung", r.Item("AutoID"), _
                                                                         r.Item("lid").ToString & "-C" & r.Item("CatalogID").ToString & _
                                                                         "-COG" & r.Item("CatalogOID").ToString & _
                                                                         "-CUG" & r.Item("CatalogUID").ToString & _
                                                                         "-ID" & r.Item("ItemIDRef").ToString, _
                                                                         r.Item("Erinnerung").ToString & "000000" _
                                                                         )
                                ' Six zeros are appended to the eight-digit Termin to form a
                                ' fourteen-digit value, the same way as for Erinnerung in the
                                ' constructor.
                                ter1.ErledigungsDT = r.Item("Termin").ToString & "000000"
                                ter1.Beschreibung = r.Item("relver").ToString

                                ' Each qualifying item is passed with its AutoId as the key and
                                ' ter1 as the event parameters.
                                ISH.PM.Runtime.ClientInterface.PMClient.CreateEventAbortExsisting(m_datasource, ProvidedNameReg, "UwmErinnerung", r.Item("AutoId"), ter1, 0)
                            End If
                        Next
                    End If

                    MsgBox("durch", MsgBoxStyle.Information, "Umweltmanagement Rechtsregister")

                End If

            Catch ex As Exception
                ' The error is shown in a message box here and not passed to LogHandler.
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Fehler...")

            End Try
        Catch ex As Exception
            LogHandler.ShowError(GetType(UwmMain), "Fehler beim Prozesse neu starten " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmnuAktivePers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuAktivePers.Click
        ' Opens the form non-modally with the same data source, so the main window stays usable
        ' while the form is open.
        Dim form As New FAktivePersonen(m_datasource)
        form.StartPosition = FormStartPosition.CenterParent
        form.Show()
    End Sub

    Private Sub cmnuUeberpruefung_Click(sender As Object, e As EventArgs) Handles cmnuUeberpruefung.Click
        ' Opens the form non-modally with the same data source, in the same way as the handler
        ' above.
        Dim form As New FUeberpruefung(m_datasource)
        form.StartPosition = FormStartPosition.CenterParent
        form.Show()
    End Sub


End Class
