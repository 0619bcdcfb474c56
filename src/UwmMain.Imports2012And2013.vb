' Two menu handlers roll the register forward by a year. Each one reads the previous year's
' register definitions and creates a fresh definition for each of them. It fills that definition
' with copies of the template items filed under one fixed group's direct subgroups, and then
' applies item rights to it. Responsibility and processor come from the template. For items whose
' remark mentions Dienststelle, they are combined with the first usable values of the matching
' item in the source register. The 2012 handler writes definitions that reference catalog 413, and
' the 2013 handler reads exactly those as its sources. All queries and inserts go through
' m_datasource.
Imports TORTERIO.BLL
Imports TORTERIO.BLL.Uwm
Imports TORTERIO.LogHandler
Imports TORTERIO.PlugInLib

Partial Public Class UwmMain
#Region "IMPORT RECHTSREGISTER 2012"
    ''' <summary>
    ''' Copies every definition that references catalog 262. For example, three source definitions
    ''' and forty matching template items give three new definitions and 120 new items. An exception
    ''' stops the run at the point where it occurs, so later source definitions are not processed,
    ''' and the message goes to ShowError.
    ''' </summary>
    Private Sub cmsImportRechtsreg2012_Click(sender As System.Object, e As System.EventArgs) Handles cmsImportRechtsreg2012.Click
        Try
            'sql command
            Dim sqlSelect As String = ""
            ' Template catalog. Its berid 130 items are the ones copied, and it becomes the
            ' catalogidref of every new definition and item. That is what lets the 2013 import
            ' find these definitions.
            Dim catalogidref As Integer = 413
            ' Root group. Its direct subgroups decide which template items are copied.
            Dim gruppenOid As Integer = 1097
            'hole die eine Gruppe
            sqlSelect = "select * from t_umw_gruppen where  autoid=" & gruppenOid
            Dim dt As DataTable = m_datasource.RunQuery(sqlSelect)
            'hole die Untergruppen
            sqlSelect = "select * from t_umw_gruppen where ogrpid=" & gruppenOid
            Dim dtgruppen As DataTable = m_datasource.RunQuery(sqlSelect)
            ' No berid or status filter is applied here, so every definition under catalog 262
            ' gets a copy.
            Dim catalogid = 262
            'hole die betroffenen Kataloge
            Dim sqlCmd As String = "select * from t_umw_definitionen where   catalogidref = " & catalogid
            Dim dtAllCats As DataTable = m_datasource.RunQuery(sqlCmd)
            'kopiere den Katalog
            For Each rowcat As DataRow In dtAllCats.Rows
                'insert Catalog
                Dim ins As InsertUpateManager = New InsertUpateManager(m_datasource, "T_umw_definitionen")
                ' berid 200 is also the value the 2013 import filters its sources on.
                ins.AddDataParameter("berid", 200)
                ins.AddDataParameter("name", "Allg. ABFALL-Rechtsregister - 2012 ")
                ins.AddDataParameter("beschreibung", "Abfall-Rechtsregister - 2012")
                ins.AddDataParameter("catalogidref", catalogidref)
                ins.AddDataParameter("sortierung", rowcat("sortierung"))
                ins.AddDataParameter("liegid", rowcat("liegid"))
                ins.AddDataParameter("oeffentlich", rowcat("oeffentlich"))
                ins.AddDataParameter("responsibles", rowcat("responsibles"))
                ins.AddDataParameter("administrators", rowcat("administrators"))
                ins.AddDataParameter("footers", rowcat("footers"))
                ' The check dates go in as text strings, not as Date values.
                ins.AddDataParameter("lastcheck", "01.07.2012")
                ins.AddDataParameter("nextcheck", "01.07.2013")
                ' The creator is the logged-in user, and crdat is the local time of the insert.
                ins.AddDataParameter("cruid", TORTERIO.RKVView.DRARALIOSecurityProvider.CurrentUser.ID)
                ins.AddDataParameter("crdat", Now)
                ins.PerformInsert()
                ' get new catid
                sqlSelect = "select max(autoid) as newcatid from t_umw_definitionen"
                Dim dtNewCatid As DataTable = m_datasource.RunQuery(sqlSelect)
                ' newCatId ties every copied item and the rights step below to this new
                ' definition.
                Dim newCatId As Integer = dtNewCatid.Rows(0).Item("newcatid")

                ' The full template set is copied again for each source definition, so each
                ' register gets its own item rows rather than shared ones.
                For Each rowgruppe As DataRow In dt.Rows
                    For Each rowuntergruppe As DataRow In dtgruppen.Rows
                        ' Selects template items with berid 130 in the template catalog that are
                        ' filed exactly under this group and subgroup.
                        sqlSelect = "select * from t_umw_items where berid=130 and catalogid=" & catalogidref & vbCrLf
                        sqlSelect &= "and catalogOid=" & rowgruppe("autoid") & " and cataloguid= " & rowuntergruppe("autoid")
                        'Das Kapitel stammt immer in der zweiten Ebene aus der Gruppe unterhalb des Titel
                        Dim dtRows As DataTable = m_datasource.RunQuery(sqlSelect)
                        For Each row As DataRow In dtRows.Rows
                            Dim insItem As New InsertUpateManager(m_datasource, "t_umw_items")
                            ' The copy belongs to the new definition but keeps the same group and
                            ' subgroup ids as its template.
                            insItem.AddDataParameter("catalogid", newCatId)
                            insItem.AddDataParameter("catalogOid", rowgruppe("autoid"))
                            insItem.AddDataParameter("catalogUID", rowuntergruppe("autoid"))
                            ' berid 230 marks register items. The source lookup below filters on
                            ' it, so copies made here are found by the next year's run.
                            insItem.AddDataParameter("berid", 230)
                            insItem.AddDataParameter("liegid", row("liegid"))
                            insItem.AddDataParameter("sortierung", row("sortierung"))
                            ' itemidref keeps the link to the template item's autoid.
                            insItem.AddDataParameter("itemidref", row("autoid"))
                            insItem.AddDataParameter("catalogidref", catalogidref)
                            insItem.AddDataParameter("paragraph", row("paragraph"))
                            insItem.AddDataParameter("relevanteVerpflichtung", row("relevanteVerpflichtung"))
                            insItem.AddDataParameter("nr", row("nr"))
                            insItem.AddDataParameter("verpflichtungWie", row("verpflichtungWie"))
                            insItem.AddDataParameter("verantwortungsbemerkung", row("verantwortungsbemerkung"))
                            ' Finds items in the source register (rowcat's autoid) with the same
                            ' sortierung. sortierung is the only link between an old item and its
                            ' new copy, so renumbering template items breaks the carry-over.
                            sqlSelect = "select * from t_umw_items where berid=230 and catalogid=" & rowcat("autoid") & " and sortierung="
                            sqlSelect &= "@sortierung"
                            Dim dtMultiRows As DataTable = m_datasource.RunQuery(sqlSelect, {m_datasource.GetNewParameter("@sortierung", row("sortierung").ToString)})
                            ' The previous register may have no item with this sortierung; the
                            ' item is then copied without carried-over persons.
                            Dim termin As String = If(dtMultiRows.Rows.Count > 0, dtMultiRows.Rows(0).Item("termin").ToString.Replace("2011", "2012"), "")
                            Dim erinnerung As String = If(dtMultiRows.Rows.Count > 0, dtMultiRows.Rows(0).Item("erinnerung").ToString.Replace("2011", "2012"), "")
                            ' Whatever the source item held, the stored deadline and reminder are
                            ' these fixed year-month-day digit strings.
                            termin = "20121231"
                            erinnerung = "20121031"
                            Dim verantwortung As String = ""
                            Dim bearbeiter As String = ""
                            ' Each field independently takes the first non-empty value, in query
                            ' row order, that contains neither of the two codes. For example, rows
                            ' with verantwortung "X0100001" and then "Y" yield "Y". If there are
                            ' no rows, or none qualifies, both stay empty.
                            For Each x As DataRow In dtMultiRows.Rows
                                If verantwortung = String.Empty Then
                                    If x("verantwortung").ToString <> String.Empty Then
                                        If Not x("verantwortung").ToString.Contains("0100001") Then
                                            If Not x("verantwortung").ToString.Contains("0100002") Then
                                                verantwortung = x("Verantwortung")
                                            End If
                                        End If
                                    End If
                                End If
                                If bearbeiter = String.Empty Then
                                    If x("bearbeiter").ToString <> String.Empty Then
                                        If Not x("bearbeiter").ToString.Contains("0100001") Then
                                            If Not x("bearbeiter").ToString.Contains("0100002") Then
                                                bearbeiter = x("bearbeiter")
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' Plain case-sensitive substring test on the template's remark. Only
                            ' these items merge template and carried-over values.
                            If row("verantwortungsbemerkung").ToString.Contains("Dienststelle") Then

                                If row("verantwortung").ToString <> String.Empty Then
                                    ' Values are joined with no separator. Template "A" plus
                                    ' carried "B" gives "AB". An empty template gives "B", and
                                    ' when nothing is carried over the template value stands
                                    ' alone.
                                    insItem.AddDataParameter("verantwortung", row("Verantwortung") & verantwortung)
                                Else
                                    insItem.AddDataParameter("verantwortung", verantwortung)
                                End If
                                ' Same merge rule as above, applied to the processor field.
                                If row("Bearbeiter").ToString <> String.Empty Then
                                    insItem.AddDataParameter("bearbeiter", row("Bearbeiter") & bearbeiter)
                                Else
                                    insItem.AddDataParameter("bearbeiter", bearbeiter)
                                End If
                            Else
                                ' All other items keep the template values exactly, and
                                ' carried-over values are dropped.
                                insItem.AddDataParameter("verantwortung", row("verantwortung"))
                                insItem.AddDataParameter("bearbeiter", row("bearbeiter"))
                            End If
                            insItem.AddDataParameter("termin", termin)
                            insItem.AddDataParameter("erinnerung", erinnerung)
                            ' Every copied item gets this same comma-separated type list, whatever
                            ' its template or source held.
                            insItem.AddDataParameter("objekttyp", "Agrarbezirksbehörde,Amtsgebäude,Bauhof,Berufsschule,Betriebswerkstätte,Bezirkshauptmannschaft,Bildungszentrum,Denkmäler und Gedenkstätten,Gästehäuser,Güterwegmeisterei,Jugend- u. Kinder-Heim, Jugendherberge,Kfz-Prüfstellen,Krankenanstalt,Kultur - sonstiges,Kunst, Kultur,Landes- u. Sonderausstellungen,Landesgesellschaften,Landesgüter,Landw. Berufs- und Fachschule,Musikschule,Öffentliche Erholungsanlagen,Oö Landesmuseen,Pflege- und Betreuungszentrum,Schulungsliegenschaft,Sonderschulen,Sonstiges,Sportstätten,Straßenmeisterei,Technische Fachschulen,Unbebaute Grundstücke,Wohnhaus")
                            ' The release flag is copied from the template item.
                            insItem.AddDataParameter("freigegeben", row("freigegeben"))
                            insItem.PerformInsert()
                        Next
                    Next
                Next
                'Rechte anpassen
                sqlSelect = "select * from t_umw_items where berid=130 and catalogidref=" & catalogidref

                Dim dtAssertions As DataTable = m_datasource.RunQuery(sqlSelect)
                ' Runs once per new definition, after all its items exist. SelectItemsLieg
                ' receives the template catalog and the new id. A Nothing result skips the rights
                ' update for this definition.
                Dim RightData = FMUmweltRechtsregisterLayer.SelectItemsLieg(catalogidref, newCatId, m_datasource)
                If Not RightData Is Nothing Then
                    For Each currentRow As CatalogItemRightsIns In RightData
                        ' Each rights entry is written back attributed to m_uid.
                        FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(currentRow, m_uid, m_datasource)
                    Next
                End If
            Next
            ' Reached only after every source definition has been processed, so it never appears
            ' after an error.
            MsgBox("durch")
        Catch ex As Exception
            ' Prefixes the exception message and reports it with UwmMain as the source type.
            ShowError(GetType(UwmMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Same procedure as the 2012 import, one year on. Source registers come from catalog 413,
    ''' templates from catalog 808 with group 1134. Fixed 2013 deadlines are used.
    ''' </summary>
    Private Sub cmnuImportRechtsregister2013_Click(sender As System.Object, e As System.EventArgs) Handles cmnuImportRechtsregister2013.Click
        ' The structure matches the 2012 handler. The differences are the stricter source filter
        ' and deadlines that are fixed from the start.
        Try
            'sql command
            Dim sqlSelect As String = ""
            ' New definitions reference 808, not 413. So a repeated run of this handler never
            ' selects its own output as a source.
            Dim catalogidref As Integer = 808
            ' Root group whose direct subgroups decide which template items of catalog 808 are
            ' copied.
            Dim gruppenOid As Integer = 1134
            'hole die eine Gruppe
            sqlSelect = "select * from t_umw_gruppen where  autoid=" & gruppenOid
            Dim dt As DataTable = m_datasource.RunQuery(sqlSelect)
            'hole die Untergruppen
            sqlSelect = "select * from t_umw_gruppen where ogrpid=" & gruppenOid
            Dim dtgruppen As DataTable = m_datasource.RunQuery(sqlSelect)
            Dim catalogid = 413
            'hole die betroffenen Kataloge
            Dim sqlCmd As String = "select * from t_umw_definitionen where status is null and berid=200 and  catalogidref = " & catalogid
            Dim dtAllCats As DataTable = m_datasource.RunQuery(sqlCmd)
            'kopiere den Katalog
            For Each rowcat As DataRow In dtAllCats.Rows
                'insert Catalog
                Dim ins As InsertUpateManager = New InsertUpateManager(m_datasource, "T_umw_definitionen")
                ins.AddDataParameter("berid", 200)
                ins.AddDataParameter("name", "Allg. ABFALL-Rechtsregister - 2013 ")
                ins.AddDataParameter("beschreibung", "Abfall-Rechtsregister - 2013")
                ins.AddDataParameter("catalogidref", catalogidref)
                ins.AddDataParameter("sortierung", rowcat("sortierung"))
                ins.AddDataParameter("liegid", rowcat("liegid"))
                ins.AddDataParameter("oeffentlich", rowcat("oeffentlich"))
                ins.AddDataParameter("responsibles", rowcat("responsibles"))
                ins.AddDataParameter("administrators", rowcat("administrators"))
                ins.AddDataParameter("footers", rowcat("footers"))
                ' Check dates move on one year from the 2012 values and are again passed as text.
                ins.AddDataParameter("lastcheck", "01.07.2013")
                ins.AddDataParameter("nextcheck", "01.07.2014")
                ins.AddDataParameter("cruid", TORTERIO.RKVView.DRARALIOSecurityProvider.CurrentUser.ID)
                ins.AddDataParameter("crdat", Now)
                ins.PerformInsert()
                ' get new catid
                sqlSelect = "select max(autoid) as newcatid from t_umw_definitionen"
                Dim dtNewCatid As DataTable = m_datasource.RunQuery(sqlSelect)
                Dim newCatId As Integer = dtNewCatid.Rows(0).Item("newcatid")

                For Each rowgruppe As DataRow In dt.Rows
                    For Each rowuntergruppe As DataRow In dtgruppen.Rows
                        ' Template items with berid 130 are read from catalog 808, limited to the
                        ' group and one direct subgroup.
                        sqlSelect = "select * from t_umw_items where berid=130 and catalogid=" & catalogidref & vbCrLf
                        sqlSelect &= "and catalogOid=" & rowgruppe("autoid") & " and cataloguid= " & rowuntergruppe("autoid")
                        'Das Kapitel stammt immer in der zweiten Ebene aus der Gruppe unterhalb des Titel
                        Dim dtRows As DataTable = m_datasource.RunQuery(sqlSelect)
                        For Each row As DataRow In dtRows.Rows
                            Dim insItem As New InsertUpateManager(m_datasource, "t_umw_items")
                            ' The copy belongs to the new definition and keeps its template's
                            ' group and subgroup ids.
                            insItem.AddDataParameter("catalogid", newCatId)
                            insItem.AddDataParameter("catalogOid", rowgruppe("autoid"))
                            insItem.AddDataParameter("catalogUID", rowuntergruppe("autoid"))
                            insItem.AddDataParameter("berid", 230)
                            insItem.AddDataParameter("liegid", row("liegid"))
                            insItem.AddDataParameter("sortierung", row("sortierung"))
                            ' itemidref points back to the template item's autoid in catalog 808.
                            insItem.AddDataParameter("itemidref", row("autoid"))
                            insItem.AddDataParameter("catalogidref", catalogidref)
                            insItem.AddDataParameter("paragraph", row("paragraph"))
                            insItem.AddDataParameter("relevanteVerpflichtung", row("relevanteVerpflichtung"))
                            insItem.AddDataParameter("nr", row("nr"))
                            insItem.AddDataParameter("verpflichtungWie", row("verpflichtungWie"))
                            insItem.AddDataParameter("verantwortungsbemerkung", row("verantwortungsbemerkung"))
                            ' The source register's items are the berid 230 copies made by the
                            ' previous year's run, matched on sortierung.
                            sqlSelect = "select * from t_umw_items where berid=230 and catalogid=" & rowcat("autoid") & " and sortierung="
                            ' sortierung goes in as a parameter, unchanged, as the copies store it.
                            sqlSelect &= "@sortierung"
                            Dim dtMultiRows As DataTable = m_datasource.RunQuery(sqlSelect, {m_datasource.GetNewParameter("@sortierung", row("sortierung").ToString)})
                            ' Unlike the 2012 handler, nothing is read from the source item for
                            ' these two fields.
                            Dim termin As String = "20131231"
                            Dim erinnerung As String = "20131031"
                            Dim verantwortung As String = ""
                            Dim bearbeiter As String = ""
                            ' Same selection as in 2012: first non-empty value per field in row
                            ' order, skipping values that contain either code.
                            For Each x As DataRow In dtMultiRows.Rows
                                If verantwortung = String.Empty Then
                                    If x("verantwortung").ToString <> String.Empty Then
                                        If Not x("verantwortung").ToString.Contains("0100001") Then
                                            If Not x("verantwortung").ToString.Contains("0100002") Then
                                                verantwortung = x("Verantwortung")
                                            End If
                                        End If
                                    End If
                                End If
                                If bearbeiter = String.Empty Then
                                    If x("bearbeiter").ToString <> String.Empty Then
                                        If Not x("bearbeiter").ToString.Contains("0100001") Then
                                            If Not x("bearbeiter").ToString.Contains("0100002") Then
                                                bearbeiter = x("bearbeiter")
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' Items whose remark contains Dienststelle append the carried-over
                            ' value directly after the template value. All others keep the
                            ' template values.
                            If row("verantwortungsbemerkung").ToString.Contains("Dienststelle") Then

                                If row("verantwortung").ToString <> String.Empty Then
                                    insItem.AddDataParameter("verantwortung", row("Verantwortung") & verantwortung)
                                Else
                                    insItem.AddDataParameter("verantwortung", verantwortung)
                                End If
                                If row("Bearbeiter").ToString <> String.Empty Then
                                    insItem.AddDataParameter("bearbeiter", row("Bearbeiter") & bearbeiter)
                                Else
                                    insItem.AddDataParameter("bearbeiter", bearbeiter)
                                End If
                            Else
                                insItem.AddDataParameter("verantwortung", row("verantwortung"))
                                insItem.AddDataParameter("bearbeiter", row("bearbeiter"))
                            End If
                            insItem.AddDataParameter("termin", termin)
                            insItem.AddDataParameter("erinnerung", erinnerung)
                            ' Same fixed type list for every item.
                            insItem.AddDataParameter("objekttyp", "Agrarbezirksbehörde,Amtsgebäude,Bauhof,Berufsschule,Betriebswerkstätte,Bezirkshauptmannschaft,Bildungszentrum,Denkmäler und Gedenkstätten,Gästehäuser,Güterwegmeisterei,Jugend- u. Kinder-Heim, Jugendherberge,Kfz-Prüfstellen,Krankenanstalt,Kultur - sonstiges,Kunst, Kultur,Landes- u. Sonderausstellungen,Landesgesellschaften,Landesgüter,Landw. Berufs- und Fachschule,Musikschule,Öffentliche Erholungsanlagen,Oö Landesmuseen,Pflege- und Betreuungszentrum,Schulungsliegenschaft,Sonderschulen,Sonstiges,Sportstätten,Straßenmeisterei,Technische Fachschulen,Unbebaute Grundstücke,Wohnhaus")
                            insItem.AddDataParameter("freigegeben", row("freigegeben"))
                            insItem.PerformInsert()
                        Next
                    Next

                Next
                'Rechte anpassen
                sqlSelect = "select * from t_umw_items where berid=130 and catalogidref=" & catalogidref

                Dim dtAssertions As DataTable = m_datasource.RunQuery(sqlSelect)
                ' Rights are adjusted once per new definition, from catalog 808 and the new id. A
                ' Nothing result skips the step.
                Dim RightData = FMUmweltRechtsregisterLayer.SelectItemsLieg(catalogidref, newCatId, m_datasource)
                If Not RightData Is Nothing Then
                    For Each currentRow As CatalogItemRightsIns In RightData
                        FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(currentRow, m_uid, m_datasource)
                    Next
                End If
            Next
            ' Shown only after the last source definition has finished.
            MsgBox("durch")
        Catch ex As Exception
            ' An exception ends the whole run, and later source definitions are not copied.
            ShowError(GetType(UwmMain), "Fehler " & ex.Message, ex)
        End Try

    End Sub

End Class
