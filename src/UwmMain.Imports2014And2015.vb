' Two menu handlers each create a new set of yearly register definitions and fill them with item
' copies, and run only after the user confirms. For each template definition, a handler inserts
' one new definition row and reads its id back as the highest autoid. It then copies the berid 130
' items of the target catalog that sit under one source group and its child groups as berid 230
' rows under that id. Responsibility values from the template's own copies are merged in, and then
' FMUmweltRechtsregisterLayer is called for the new definition. The 2015 handler reads the
' definitions that the 2014 handler writes (catalogidref 966), so it depends on the 2014 handler
' having run first.
Imports TORTERIO.XMLStructure
Imports TORTERIO.BLL
Imports TORTERIO.BLL.Uwm
Imports TORTERIO.PlugInLib

Partial Public Class UwmMain
    ''' <summary>
    ''' Takes its templates from definitions under catalog 808 and writes the new definitions under
    ''' catalog 966. If the user answers No, nothing is read or written.
    ''' </summary>
    Private Sub cmnuImportRechtsregister2014_Click(sender As Object, e As EventArgs) Handles cmnuImportRechtsregister2014.Click
        Try

            Dim sSQL As String = ""
            ' Everything below, including every database call, runs only on an explicit Yes.
            If MsgBox("Wollen Sie den Import starten", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' ziel_catalogid has two roles: it becomes catalogidref of every new definition
                ' and item copy, and it is the catalogid filter that selects the source items
                ' further down.
                Dim ziel_catalogid As Integer = 966
                ' One group is read by its autoid and all groups whose ogrpid points to it are
                ' read separately. The item loops run over every pair of the two results, so if
                ' either query is empty no items are copied, though the definitions are still
                ' inserted.
                Dim quell_Catid As Integer = 1169

                sSQL = "select * from t_umw_gruppen where  autoid=" & quell_Catid
                Dim dtKategorien As DataTable = m_datasource.RunQuery(sSQL)
                sSQL = "select * from t_umw_gruppen where ogrpid=" & quell_Catid
                Dim dtSelGruppen As DataTable = m_datasource.RunQuery(sSQL)


                ' Each template row returned here produces its own new definition with its own
                ' full set of item copies, so N template rows give N new definitions.
                Dim ori_catalogid As Integer = 808
                ' Only template rows with a NULL status and berid 200 are used.
                Dim sSQLDef As String = "select * from t_umw_definitionen where status is null and berid=200 and  catalogidref = " & ori_catalogid
                Dim dtDefsOri As DataTable = m_datasource.RunQuery(sSQLDef)

                ' The order inside each pass matters: insert the definition, read its id, copy the
                ' items under that id, then apply rights for it. The later steps all need
                ' newCatid.
                For Each row As DataRow In dtDefsOri.Rows
                    Dim newManager As New TORTERIO.BLL.InsertUpateManager(m_datasource, "T_umw_definitionen")

                    newManager.AddDataParameter("berid", 200)
                    ' Name and description are fixed texts, so every definition created in one run
                    ' shares them. Only the columns read from the template row differ between
                    ' them.
                    newManager.AddDataParameter("name", "Allg. ABFALL-Rechtsregister - 2014 ")
                    newManager.AddDataParameter("beschreibung", "Abfall-Rechtsregister - 2014")
                    newManager.AddDataParameter("catalogidref", ziel_catalogid)
                    ' sortierung, liegid, oeffentlich, responsibles, administrators and footers
                    ' are passed on from the template definition as they are.
                    newManager.AddDataParameter("sortierung", row.Item("sortierung"))
                    newManager.AddDataParameter("liegid", row.Item("liegid"))
                    newManager.AddDataParameter("oeffentlich", row.Item("oeffentlich"))
                    newManager.AddDataParameter("responsibles", row.Item("responsibles"))
                    newManager.AddDataParameter("administrators", row.Item("administrators"))
                    newManager.AddDataParameter("footers", row.Item("footers"))
                    ' lastcheck and nextcheck are passed as day.month.year strings, while termin
                    ' and erinnerung below use the yyyyMMdd form. Each is converted by whatever
                    ' the manager and database do with a string.
                    newManager.AddDataParameter("lastcheck", "01.01.2014")
                    newManager.AddDataParameter("nextcheck", "31.12.2014")
                    ' Creator and creation time are the logged-in user and the local clock at the
                    ' moment of this insert.
                    newManager.AddDataParameter("cruid", DRARALIOSecurityProvider.CurrentUser.ID)
                    newManager.AddDataParameter("crdat", Now)
                    newManager.PerformInsert()

                    ' newCatid is taken as the highest autoid in the table right after the insert.
                    ' It becomes the catalogid of every item copy and the definition id passed to
                    ' SelectItemsLieg.
                    sSQLDef = "select max(autoid) as newcatid from t_umw_definitionen"
                    Dim dtnewDefs As DataTable = m_datasource.RunQuery(sSQLDef)
                    Dim newCatid As Integer = dtnewDefs.Rows(0).Item("newcatid")

                    For Each gruppeRow As DataRow In dtKategorien.Rows

                        For Each subgruppeRow As DataRow In dtSelGruppen.Rows
                            ' The source items are berid 130 rows of the target catalog in the
                            ' current group and child group, and vbNewLine separates the two
                            ' halves of the WHERE clause. Example: group 1169 and a child group
                            ' 1170 give "catalogid=966" followed by "and catalogOid=1169 and
                            ' cataloguid= 1170". The query does not depend on the template row, so
                            ' every new definition receives the same set of copies.
                            Dim sSQLGruppen As String = "select * from t_umw_items where berid=130 and catalogid=" & ziel_catalogid & vbNewLine
                            sSQLGruppen += "and catalogOid=" & gruppeRow.Item("autoid") & " and cataloguid= " & subgruppeRow.Item("autoid")

                            Dim dtSelKategorienItems As DataTable = m_datasource.RunQuery(sSQLGruppen)
                            For Each subItemRow As DataRow In dtSelKategorienItems.Rows

                                ' Each copy gets berid 230. It links to the new definition through
                                ' catalogid, to its source item through itemidref, and keeps the
                                ' target catalog in catalogidref.
                                Dim newitemManagerKat As New TORTERIO.BLL.InsertUpateManager(m_datasource, "t_umw_items")
                                newitemManagerKat.AddDataParameter("catalogid", newCatid)
                                newitemManagerKat.AddDataParameter("catalogOid", gruppeRow.Item("autoid"))
                                newitemManagerKat.AddDataParameter("catalogUID", subgruppeRow.Item("autoid"))
                                newitemManagerKat.AddDataParameter("berid", 230)
                                newitemManagerKat.AddDataParameter("liegid", subItemRow.Item("liegid"))
                                newitemManagerKat.AddDataParameter("sortierung", subItemRow.Item("sortierung"))
                                newitemManagerKat.AddDataParameter("itemidref", subItemRow.Item("autoid"))
                                newitemManagerKat.AddDataParameter("catalogidref", ziel_catalogid)
                                newitemManagerKat.AddDataParameter("paragraph", subItemRow.Item("paragraph"))
                                newitemManagerKat.AddDataParameter("relevanteVerpflichtung", subItemRow.Item("relevanteVerpflichtung"))
                                newitemManagerKat.AddDataParameter("nr", subItemRow.Item("nr"))
                                newitemManagerKat.AddDataParameter("verpflichtungWie", subItemRow.Item("verpflichtungWie"))
                                newitemManagerKat.AddDataParameter("verantwortungsbemerkung", subItemRow.Item("verantwortungsbemerkung"))

                                ' Finds the items already copied (berid 230) under the previous
                                ' year's definition (row autoid) that have the same sortierung.
                                ' The value goes in as a parameter, unchanged, as the copies store it.
                                Dim sSQLDoubles As String = "select * from t_umw_items where berid=230 and catalogid=" & row.Item("autoid") & " and sortierung=@sortierung"
                                ' Because catalogid is the template's autoid, a new definition
                                ' only inherits from copies made for the single definition it was
                                ' created from.
                                Dim dtDoubles As DataTable = m_datasource.RunQuery(sSQLDoubles, {m_datasource.GetNewParameter("@sortierung", subItemRow.Item("sortierung").ToString)})

                                ' Deadline and reminder are fixed yyyyMMdd strings, identical for
                                ' every copy made in this run.
                                Dim termin As String = "20141130"
                                Dim erinnerung As String = "20140930"


                                ' An empty string means no value has been found yet. Each variable
                                ' is set at most once by the loop below.
                                Dim verantwortungAFTvorhanden As String = ""
                                Dim bearbeiterAftvorhanden As String = ""

                                ' The first matching old copy, in the order the query returns
                                ' them, whose verantwortung is non-empty and contains neither
                                ' "0100001" nor "0100002" supplies verantwortungAFTvorhanden.
                                ' bearbeiter is chosen the same way but independently, so the two
                                ' values may come from different rows. Example: verantwortung
                                ' values "0100001X" then "ABC" select "ABC".
                                For Each dblrow As DataRow In dtDoubles.Rows
                                    If verantwortungAFTvorhanden = String.Empty AndAlso dblrow("verantwortung").ToString <> String.Empty _
                                        AndAlso Not dblrow("verantwortung").ToString.Contains("0100001") _
                                        AndAlso Not dblrow("verantwortung").ToString.Contains("0100002") _
                                        Then
                                        verantwortungAFTvorhanden = dblrow("Verantwortung")
                                    End If
                                    If bearbeiterAftvorhanden = String.Empty AndAlso dblrow("bearbeiter").ToString <> String.Empty _
                                        AndAlso Not dblrow("bearbeiter").ToString.Contains("0100001") _
                                        AndAlso Not dblrow("bearbeiter").ToString.Contains("0100002") _
                                        Then
                                        bearbeiterAftvorhanden = dblrow("bearbeiter")
                                    End If
                                Next

                                ' Carried-over values are used only when verantwortungsbemerkung
                                ' contains "Dienststelle", and the check is case-sensitive. The
                                ' old value is appended directly with no separator: source "X"
                                ' plus carried "Y" stores "XY". If nothing was carried over, the
                                ' source value is stored alone.
                                If subItemRow.Item("verantwortungsbemerkung").ToString.Contains("Dienststelle") Then
                                    If subItemRow.Item("verantwortung").ToString <> String.Empty Then
                                        newitemManagerKat.AddDataParameter("verantwortung", subItemRow.Item("Verantwortung") & verantwortungAFTvorhanden)
                                    Else
                                        ' If the source value is empty, only the carried value is
                                        ' stored, which is an empty string when no old copy
                                        ' qualified.
                                        newitemManagerKat.AddDataParameter("verantwortung", verantwortungAFTvorhanden)
                                    End If

                                    If subItemRow.Item("Bearbeiter").ToString <> String.Empty Then
                                        newitemManagerKat.AddDataParameter("bearbeiter", subItemRow.Item("Bearbeiter") & bearbeiterAftvorhanden)
                                    Else
                                        newitemManagerKat.AddDataParameter("bearbeiter", bearbeiterAftvorhanden)
                                    End If
                                Else
                                    ' Without "Dienststelle" the copy keeps the source item's
                                    ' responsible and editor unchanged, and nothing from older
                                    ' copies is used.
                                    newitemManagerKat.AddDataParameter("verantwortung", subItemRow.Item("verantwortung"))
                                    newitemManagerKat.AddDataParameter("bearbeiter", subItemRow.Item("bearbeiter"))
                                End If

                                newitemManagerKat.AddDataParameter("termin", termin)
                                newitemManagerKat.AddDataParameter("erinnerung", erinnerung)
                                ' Every copy receives this same fixed comma-joined list of object
                                ' types, regardless of the source item.
                                newitemManagerKat.AddDataParameter("objekttyp", "Agrarbezirksbehörde,Amtsgebäude,Bauhof,Berufsschule,Betriebswerkstätte" &
                                                                   ",Bezirkshauptmannschaft,Bildungszentrum,Denkmäler und Gedenkstätten,Gästehäuser" &
                                                                   ",Güterwegmeisterei,Jugend- u. Kinder-Heim, Jugendherberge,Kfz-Prüfstellen" &
                                                                   ",Krankenanstalt,Kultur - sonstiges,Kunst, Kultur,Landes- u. Sonderausstellungen" &
                                                                   ",Landesgesellschaften,Landesgüter,Landw. Berufs- und Fachschule,Musikschule" &
                                                                   ",Öffentliche Erholungsanlagen,Oö Landesmuseen,Pflege- und Betreuungszentrum" &
                                                                   ",Schulungsliegenschaft,Sonderschulen,Sonstiges,Sportstätten,Straßenmeisterei" &
                                                                   ",Technische Fachschulen,Unbebaute Grundstücke,Wohnhaus")
                                newitemManagerKat.AddDataParameter("freigegeben", subItemRow.Item("freigegeben"))
                                ' One insert per source item per template definition. Example: 3
                                ' template rows and 40 matching items add 3 definitions and 120
                                ' item rows.
                                newitemManagerKat.PerformInsert()

                            Next

                        Next

                    Next


                    sSQL = "select * from t_umw_items where berid=130 and catalogidref=" & ziel_catalogid
                    Dim dt As DataTable = m_datasource.RunQuery(sSQL)

                    ' Runs only after all copies for this definition exist. The target catalog and
                    ' the new definition id go to SelectItemsLieg, and each returned item is
                    ' passed with m_uid to UpdateItemRightsLieg.
                    Dim catItems = FMUmweltRechtsregisterLayer.SelectItemsLieg(ziel_catalogid, newCatid, m_datasource)
                    ' A Nothing result skips the rights step for this definition only, and the
                    ' loop continues with the next template row.
                    If Not catItems Is Nothing Then
                        For Each item As CatalogItemRightsIns In catItems
                            FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(item, m_uid, m_datasource)
                        Next
                    End If
                Next

                ' Shown once when all template rows are done. It also appears when no template row
                ' was found and nothing was inserted.
                MsgBox("durch")

            End If
        Catch ex As Exception
            ' An exception ends the whole run where it occurred and is reported with its message.
            ' The handler does not remove any definitions or items inserted before it.
            TORTERIO.LogHandler.ShowError(GetType(UwmMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same steps with the 2015 values. Its templates are the berid 200 definitions under
    ''' catalog 966, which the 2014 handler inserts, so the responsibilities it inherits come from
    ''' the 2014 copies.
    ''' </summary>
    Private Sub cmnuImportRechtsregister2015_Click(sender As Object, e As EventArgs) Handles cmnuImportRechtsregister2015.Click
        Try

            Dim sSQL As String = ""
            If MsgBox("Wollen Sie den Import starten", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' Items are copied from catalog 1124 and the groups under 1205, not from the 2014
                ' copies. Only responsibilities are taken from those.
                Dim ziel_catalogid As Integer = 1124
                Dim quell_Catid As Integer = 1205

                sSQL = "select * from t_umw_gruppen where  autoid=" & quell_Catid
                Dim dtKategorien As DataTable = m_datasource.RunQuery(sSQL)
                sSQL = "select * from t_umw_gruppen where ogrpid=" & quell_Catid
                Dim dtSelGruppen As DataTable = m_datasource.RunQuery(sSQL)


                ' Catalog 966 is the 2014 handler's target catalog, so an empty result here
                ' usually means that handler has not run. In that case the handler inserts nothing
                ' and only shows the closing message.
                Dim ori_catalogid As Integer = 966
                Dim sSQLDef As String = "select * from t_umw_definitionen where status is null and berid=200 and  catalogidref = " & ori_catalogid
                Dim dtDefsOri As DataTable = m_datasource.RunQuery(sSQLDef)

                For Each row As DataRow In dtDefsOri.Rows
                    Dim newManager As New TORTERIO.BLL.InsertUpateManager(m_datasource, "T_umw_definitionen")

                    newManager.AddDataParameter("berid", 200)
                    ' Fixed 2015 texts shared by every definition created in this run.
                    newManager.AddDataParameter("name", "Allg. ABFALL-Rechtsregister - 2015 ")
                    newManager.AddDataParameter("beschreibung", "Abfall-Rechtsregister - 2015")
                    newManager.AddDataParameter("catalogidref", ziel_catalogid)
                    newManager.AddDataParameter("sortierung", row.Item("sortierung"))
                    newManager.AddDataParameter("liegid", row.Item("liegid"))
                    newManager.AddDataParameter("oeffentlich", row.Item("oeffentlich"))
                    newManager.AddDataParameter("responsibles", row.Item("responsibles"))
                    newManager.AddDataParameter("administrators", row.Item("administrators"))
                    newManager.AddDataParameter("footers", row.Item("footers"))
                    ' Day.month.year strings again, one calendar year apart from the 2014 values.
                    newManager.AddDataParameter("lastcheck", "01.01.2015")
                    newManager.AddDataParameter("nextcheck", "31.12.2015")
                    newManager.AddDataParameter("cruid", DRARALIOSecurityProvider.CurrentUser.ID)
                    newManager.AddDataParameter("crdat", Now)
                    newManager.PerformInsert()

                    ' The id read here is used for the item copies and the rights call of this
                    ' pass only.
                    sSQLDef = "select max(autoid) as newcatid from t_umw_definitionen"
                    Dim dtnewDefs As DataTable = m_datasource.RunQuery(sSQLDef)
                    Dim newCatid As Integer = dtnewDefs.Rows(0).Item("newcatid")

                    For Each gruppeRow As DataRow In dtKategorien.Rows

                        For Each subgruppeRow As DataRow In dtSelGruppen.Rows
                            ' Same selection as in 2014 with catalog 1124. The copies therefore
                            ' repeat for every template definition and differ only in catalogid
                            ' and carried-over values.
                            Dim sSQLGruppen As String = "select * from t_umw_items where berid=130 and catalogid=" & ziel_catalogid & vbNewLine
                            sSQLGruppen += "and catalogOid=" & gruppeRow.Item("autoid") & " and cataloguid= " & subgruppeRow.Item("autoid")

                            Dim dtSelKategorienItems As DataTable = m_datasource.RunQuery(sSQLGruppen)
                            For Each subItemRow As DataRow In dtSelKategorienItems.Rows

                                Dim newitemManagerKat As New TORTERIO.BLL.InsertUpateManager(m_datasource, "t_umw_items")
                                newitemManagerKat.AddDataParameter("catalogid", newCatid)
                                newitemManagerKat.AddDataParameter("catalogOid", gruppeRow.Item("autoid"))
                                newitemManagerKat.AddDataParameter("catalogUID", subgruppeRow.Item("autoid"))
                                newitemManagerKat.AddDataParameter("berid", 230)
                                newitemManagerKat.AddDataParameter("liegid", subItemRow.Item("liegid"))
                                newitemManagerKat.AddDataParameter("sortierung", subItemRow.Item("sortierung"))
                                newitemManagerKat.AddDataParameter("itemidref", subItemRow.Item("autoid"))
                                newitemManagerKat.AddDataParameter("catalogidref", ziel_catalogid)
                                newitemManagerKat.AddDataParameter("paragraph", subItemRow.Item("paragraph"))
                                newitemManagerKat.AddDataParameter("relevanteVerpflichtung", subItemRow.Item("relevanteVerpflichtung"))
                                newitemManagerKat.AddDataParameter("nr", subItemRow.Item("nr"))
                                newitemManagerKat.AddDataParameter("verpflichtungWie", subItemRow.Item("verpflichtungWie"))
                                newitemManagerKat.AddDataParameter("verantwortungsbemerkung", subItemRow.Item("verantwortungsbemerkung"))

                                ' row is a definition made by the 2014 import, so berid 230 with
                                ' this catalogid finds exactly the item copies created for it,
                                ' matched on sortierung.
                                Dim sSQLDoubles As String = "select * from t_umw_items where berid=230 and catalogid=" & row.Item("autoid") & " and sortierung=@sortierung"
                                Dim dtDoubles As DataTable = m_datasource.RunQuery(sSQLDoubles, {m_datasource.GetNewParameter("@sortierung", subItemRow.Item("sortierung").ToString)})

                                ' Fixed yyyyMMdd strings for every 2015 copy.
                                Dim termin As String = "20151130"
                                Dim erinnerung As String = "20150930"


                                Dim verantwortungAFTvorhanden As String = ""
                                Dim bearbeiterAftvorhanden As String = ""

                                ' The same first-match rule as in 2014: empty values and values
                                ' containing either listed code are skipped, and responsible and
                                ' editor are picked independently.
                                For Each dblrow As DataRow In dtDoubles.Rows
                                    If verantwortungAFTvorhanden = String.Empty AndAlso dblrow("verantwortung").ToString <> String.Empty _
                                        AndAlso Not dblrow("verantwortung").ToString.Contains("0100001") _
                                        AndAlso Not dblrow("verantwortung").ToString.Contains("0100002") _
                                        Then
                                        verantwortungAFTvorhanden = dblrow("Verantwortung")
                                    End If
                                    If bearbeiterAftvorhanden = String.Empty AndAlso dblrow("bearbeiter").ToString <> String.Empty _
                                        AndAlso Not dblrow("bearbeiter").ToString.Contains("0100001") _
                                        AndAlso Not dblrow("bearbeiter").ToString.Contains("0100002") _
                                        Then
                                        bearbeiterAftvorhanden = dblrow("bearbeiter")
                                    End If
                                Next

                                ' Only "Dienststelle" items append the value inherited from 2014
                                ' to their own value. All other items keep the source value
                                ' unchanged.
                                If subItemRow.Item("verantwortungsbemerkung").ToString.Contains("Dienststelle") Then
                                    If subItemRow.Item("verantwortung").ToString <> String.Empty Then
                                        newitemManagerKat.AddDataParameter("verantwortung", subItemRow.Item("Verantwortung") & verantwortungAFTvorhanden)
                                    Else
                                        newitemManagerKat.AddDataParameter("verantwortung", verantwortungAFTvorhanden)
                                    End If

                                    If subItemRow.Item("Bearbeiter").ToString <> String.Empty Then
                                        newitemManagerKat.AddDataParameter("bearbeiter", subItemRow.Item("Bearbeiter") & bearbeiterAftvorhanden)
                                    Else
                                        newitemManagerKat.AddDataParameter("bearbeiter", bearbeiterAftvorhanden)
                                    End If
                                Else
                                    newitemManagerKat.AddDataParameter("verantwortung", subItemRow.Item("verantwortung"))
                                    newitemManagerKat.AddDataParameter("bearbeiter", subItemRow.Item("bearbeiter"))
                                End If

                                newitemManagerKat.AddDataParameter("termin", termin)
                                newitemManagerKat.AddDataParameter("erinnerung", erinnerung)
                                newitemManagerKat.AddDataParameter("objekttyp", "Agrarbezirksbehörde,Amtsgebäude,Bauhof,Berufsschule,Betriebswerkstätte" &
                                                                   ",Bezirkshauptmannschaft,Bildungszentrum,Denkmäler und Gedenkstätten,Gästehäuser" &
                                                                   ",Güterwegmeisterei,Jugend- u. Kinder-Heim, Jugendherberge,Kfz-Prüfstellen" &
                                                                   ",Krankenanstalt,Kultur - sonstiges,Kunst, Kultur,Landes- u. Sonderausstellungen" &
                                                                   ",Landesgesellschaften,Landesgüter,Landw. Berufs- und Fachschule,Musikschule" &
                                                                   ",Öffentliche Erholungsanlagen,Oö Landesmuseen,Pflege- und Betreuungszentrum" &
                                                                   ",Schulungsliegenschaft,Sonderschulen,Sonstiges,Sportstätten,Straßenmeisterei" &
                                                                   ",Technische Fachschulen,Unbebaute Grundstücke,Wohnhaus")
                                newitemManagerKat.AddDataParameter("freigegeben", subItemRow.Item("freigegeben"))
                                ' Each source item is inserted once for every 2014 definition used
                                ' as a template.
                                newitemManagerKat.PerformInsert()

                            Next

                        Next

                    Next


                    sSQL = "select * from t_umw_items where berid=130 and catalogidref=" & ziel_catalogid
                    Dim dt As DataTable = m_datasource.RunQuery(sSQL)

                    ' Rights are applied per new definition after its items exist, and a Nothing
                    ' result skips only this definition.
                    Dim catItems = FMUmweltRechtsregisterLayer.SelectItemsLieg(ziel_catalogid, newCatid, m_datasource)
                    If Not catItems Is Nothing Then
                        For Each item As CatalogItemRightsIns In catItems
                            FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(item, m_uid, m_datasource)
                        Next
                    End If
                Next

                ' Also appears when catalog 966 had no qualifying definitions and nothing was
                ' written.
                MsgBox("durch")

            End If
        Catch ex As Exception
            ' Rows inserted before the failure remain in the database, so running the import again
            ' adds a second set of definitions alongside them.
            TORTERIO.LogHandler.ShowError(GetType(UwmMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

End Class
