' Covers four jobs of the main environmental-management form: copying missing asset-management
' items into the environmental tables, registering the module's search provider, jumping to a
' legal-register entry when a session value changes, and a one-off import that clones berid 200
' definitions and their items into a new catalog. All four work through the shared m_datasource,
' and the sync and the rights update also stamp records with m_uid. The navigation handler drives
' the UI by calling grid click handlers directly. Each click opens the control that the next step
' then looks for in panMain, so the steps must run in that order.
Imports TORTERIO.BLL
Imports TORTERIO.XMLStructure
Imports TORTERIO.PlugInLib
Imports RKVView.BLL
Imports System.Data.Common

Partial Public Class UwmMain
    ''' <summary>
    ''' Takes every checked inventory row and loads the berid 200 definitions whose liegid is that
    ''' row's inventory number. For each definition it asks the stored procedure for the matching
    ''' asset items. Only items that have no t_umw_items row yet are inserted, so running the sync
    ''' twice adds nothing new.
    ''' </summary>
    Private Sub cmnuAnlagenSynch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuAnlagenSynch.Click

        If MsgBox("Wollen Sie die noch nicht angelegten Punkte aus dem Anlagenmanagement" + vbNewLine + _
                     "in das Umweltmanagement übernehmen?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            For Each row As DataGridViewRow In dgInv.Rows
                ' Only rows whose selection cell equals 1 are processed; all other rows are
                ' skipped entirely.
                If row.Cells(colSelected.Name).Value = 1 Then
                    ' Single quotes in the inventory number are doubled so that the value can sit
                    ' inside the SQL string literal.
                    Dim query As String = "select * from t_umw_definitionen where berid=200 and  liegid='" & Convert.ToString(row.Cells(colInventarnr.Name).Value).Replace("'", "''") & "'"
                    Dim dt As DataTable = m_datasource.RunQuery(query)

                    For Each dter As DataRow In dt.Rows

                        Dim lstWhere As New List(Of DbParameter)
                        lstWhere.Add(m_datasource.GetNewParameter("@rkvid", row.Cells(colInventarnr.Name).Value))
                        lstWhere.Add(m_datasource.GetNewParameter("@catalogid", dter.Item("catalogidref")))

                        ' The procedure receives the inventory number and the definition's
                        ' catalogidref; each returned row supplies the itemid and catalogid used
                        ' in the existence check below.
                        Dim dt1 As DataTable = m_datasource.ExcecuteProcedureQuery("dbo.spGetUmweltAnlagenItems", lstWhere.ToArray)
                        For Each rower As DataRow In dt1.Rows
                            ' A row already exists when all three keys match: the source item, its
                            ' catalog and the target definition (dter's autoid). Any match means
                            ' that item was synced before.
                            Dim queryitem As String = "select  * from t_umw_items where itemidref=" & rower.Item("itemid") & " and catalogidref=" & rower.Item("catalogid") & " and catalogid=" & dter.Item("autoid")
                            Dim dtitem As DataTable = m_datasource.RunQuery(queryitem)
                            ' The first six characters of the inventory number (the site number) are
                            ' passed on; a shorter number is passed on whole.
                            If dtitem.Rows.Count = 0 Then
                                'INSERT
                                FMUmweltRechtsregisterLayer.InsertAnlagenZuweisung(m_datasource, rower, dter.Item("autoid"), m_uid, Strings.Left(row.Cells(colInventarnr.Name).Value.ToString, 6))
                            Else
                            End If

                        Next

                    Next

                End If
            Next

            ' This message appears once the loops finish, whether or not anything was inserted.
            MsgBox("Umweltdaten synchronisiert (Anlagenmanagement)")
        End If

    End Sub

    ''' <summary>
    ''' Creates the shared UmweltSearchProvider once and adds it to the plug-in manager under its
    ''' Id. The Instance check keeps later calls from creating or adding a second provider. With no
    ''' PlugInManager nothing happens.
    ''' </summary>
    Private Sub RegisterSearchProvider()
        If (PlugInManager IsNot Nothing) Then

            If (UmweltSearchProvider.Instance Is Nothing) Then
                UmweltSearchProvider.Instance = New UmweltSearchProvider(m_datasource)
                PlugInManager.SearchProviders.Add(UmweltSearchProvider.Instance.Id, UmweltSearchProvider.Instance)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns the first DataRow for the item AutoID, or Nothing when no row comes back. No return
    ''' type is declared, so callers receive an Object. The left joins keep the item row even when
    ''' its catalog is not a berid 200 definition; the def columns are then DBNull. Paragraph falls
    ''' back to the referenced item: item 50 with a NULL Paragraph and ItemIDRef 12 yields item 12's
    ''' Paragraph.
    ''' </summary>
    Private Function GetDefinitionFromItemAutoID(id As Integer)
        Dim query As String = "select def.*, case when item.Paragraph is NULL then aitem.Paragraph else item.Paragraph end as Paragraph from T_UMW_items as item" + vbNewLine
        query += "left join T_UMW_DEFINITIONEN as def on item.CatalogID = def.AutoID and def.BerID = 200" + vbNewLine
        query += "left join T_UMW_items as aitem on item.ItemIDRef = aitem.AutoID" + vbNewLine
        query += "where item.AutoID = " & id

        Dim dt As DataTable = Me.m_datasource.RunQuery(query)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Return dt.Rows(0)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Reacts only to the "Umw_ShowRechtsregister" key, whose new value is an item AutoID. err
    ''' stays Nothing only when every step succeeds. Any other value, even an empty string, ends in
    ''' the warning box with err appended.
    ''' </summary>
    Private Sub OnSessionValueChanged(sender As Object, e As TORTERIO.SessionValueChangedEventArgs)
        Select Case (e.Key)
            Case "Umw_ShowRechtsregister"
                Dim err As String = Nothing
                Try
                    Dim newItemID As Integer = e.NewValue

                    ' Matching controls are gathered first and closed afterwards, so CloseControl
                    ' never runs while panMain.Controls is being enumerated.
                    Dim usercontrolRR As New List(Of ucCatalogRightsEdit)
                    Dim usercontrolInventory As New List(Of ucCatalogs)

                    For Each obj As Control In Me.panMain.Controls
                        If TypeOf (obj) Is ucCatalogRightsEdit Then
                            usercontrolRR.Add(obj)
                        ElseIf TypeOf (obj) Is ucCatalogs Then
                            usercontrolInventory.Add(obj)
                        End If
                    Next

                    For Each uc As ucCatalogRightsEdit In usercontrolRR
                        uc.CloseControl()
                    Next

                    For Each uc As ucCatalogs In usercontrolInventory
                        uc.CloseControl()
                    Next

                    'suchbox zurcksetzen
                    Me.txtFilter.Text = ""
                    ' Lets pending window messages be handled before the lookup and the simulated
                    ' clicks. The later DoEvents calls serve the same purpose before the panel is
                    ' searched again.
                    Application.DoEvents()
                    'in der Liste suchen
                    Dim def = GetDefinitionFromItemAutoID(newItemID)
                    ' def is Nothing when the AutoID has no item row; that path sets err to an
                    ' empty string, so the box still appears, just without details.
                    If def IsNot Nothing Then

                        ' The DBNull test runs first, because a definition column from the left
                        ' join is DBNull when no berid 200 definition matched.
                        If Not IsDBNull(def("LiegID")) AndAlso def("LiegID") IsNot Nothing Then
                            'rr auswählen

                            Dim lieg_ID As String = def("LiegID").ToString
                            ' AutoID goes through ToString and is then converted implicitly to
                            ' Integer for the catalog-row comparison.
                            Dim cat_ID As Integer = def("AutoID").ToString


                            For Each row As DataGridViewRow In Me.dgInv.Rows

                                ' Rows are matched by the bound RKV_ID. When no row matches,
                                ' nothing is clicked, and ucat below stays Nothing unless a
                                ' catalog control is still in the panel.
                                If row.DataBoundItem("RKV_ID") = lieg_ID Then
                                    ' Calling the handler with the colRefRegister column index
                                    ' acts like clicking that cell, which is expected to open the
                                    ' ucCatalogs control that is searched for next.
                                    dgInv_CellContentClick(Me.dgInv, New DataGridViewCellEventArgs(row.Cells(colRefRegister.Name).ColumnIndex, row.Index))
                                    Exit For
                                End If
                            Next

                            Application.DoEvents()
                            Dim ucat As ucCatalogs = Nothing
                            For Each obj In Me.panMain.Controls
                                If TypeOf (obj) Is ucCatalogs Then
                                    ucat = obj
                                    Exit For
                                End If
                            Next

                            'catalog auswählen
                            If ucat IsNot Nothing Then
                                For Each row As DataGridViewRow In ucat.dgRegister.Rows
                                    ' The catalog row is picked by the definition's AutoID, the
                                    ' same value that was read into cat_ID.
                                    If row.DataBoundItem("autoid") = cat_ID Then

                                        ' Simulates a click on the edit column of the matching
                                        ' catalog row, which is expected to open the
                                        ' ucCatalogRightsEdit control.
                                        ucat.dgRegister_CellContentClick(ucat.dgRegister, New DataGridViewCellEventArgs(ucat.colEdit.Index, row.Index))
                                        Exit For
                                    End If
                                Next

                                Application.DoEvents()
                                Dim rrUC As ucCatalogRightsEdit = Nothing
                                For Each obj In Me.panMain.Controls
                                    If TypeOf (obj) Is ucCatalogRightsEdit Then
                                        rrUC = obj
                                        Exit For
                                    End If
                                Next

                                If rrUC IsNot Nothing Then
                                    'filtern
                                    rrUC.m_GridContainer.tbFilter.Text = def("Paragraph").ToString

                                    ' Having put the paragraph text into the filter box, this
                                    ' calls the filter handler directly with a new WPF
                                    ' RoutedEventArgs, so the rights list narrows to that
                                    ' paragraph.
                                    rrUC.OnFilterClick(rrUC.m_GridContainer.cmdFilter, New Windows.RoutedEventArgs)

                                Else
                                    err = "Rechtsregister konnte nicht gefunden werden!"
                                End If
                            Else
                                err = "RKV-ID konnte nicht gefunden werden!"
                            End If
                        Else
                            err = "RKV-ID konnte nicht gefunden werden!"
                        End If
                    Else
                        err = ""
                    End If
                Catch ex As Exception
                    ' The full exception text, stack trace included, becomes the detail line of
                    ' the warning.
                    err = ex.ToString
                End Try
                If err IsNot Nothing Then
                    MsgBox("Es konnte nicht zu dem gewünschten Element navigiert werden!" & vbNewLine & err, MsgBoxStyle.Exclamation)
                End If


        End Select
    End Sub

    ''' <summary>
    ''' One-off import. For each berid 200 definition with a NULL status in the old catalog
    ''' (oldCatalogidref), it inserts a new definition under newCatalogidref. It then copies the
    ''' matching berid 130 items as berid 230 items, filling the responsibility fields from the
    ''' previous definition's items, and finally updates the item rights. Any exception ends the
    ''' import at that point; the catch only logs it.
    ''' </summary>
    Private Sub ImportRechtsregister2017ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportRechtsregister2017ToolStripMenuItem.Click
        Try
            Dim query As String = ""

            If MsgBox("Wollen Sie den Import starten", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim newCatalogidref As Integer = 1430
                Dim groupid As Integer = 1308
                query = "select * from t_umw_gruppen where  autoid=" & groupid
                Dim dt2 As DataTable = m_datasource.RunQuery(query)
                ' dtg holds the subgroups whose parent ogrpid is groupid; dt2 holds the group row
                ' itself.
                query = "select * from t_umw_gruppen where ogrpid=" & groupid
                Dim dtg As DataTable = m_datasource.RunQuery(query)

                Dim oldCatalogidref As Integer = 1291
                query = "select * from t_umw_definitionen where status is null and berid=200 and  catalogidref = " & oldCatalogidref


                Dim dt1 As DataTable = m_datasource.RunQuery(query)

                For Each row As DataRow In dt1.Rows
                    ' The new definition takes fixed values for name, description and check dates.
                    ' Sort order, liegid, visibility, responsibles, administrators and footers are
                    ' copied from the old row.
                    Dim idm As New InsertUpateManager(m_datasource, "T_umw_definitionen")
                    idm.AddDataParameter("berid", 200)
                    idm.AddDataParameter("name", "Allg. ABFALL-Rechtsregister - 2017 ")
                    idm.AddDataParameter("beschreibung", "Abfall-Rechtsregister - 2017")
                    idm.AddDataParameter("catalogidref", newCatalogidref)
                    idm.AddDataParameter("sortierung", row.Item("sortierung"))
                    idm.AddDataParameter("liegid", row.Item("liegid"))
                    idm.AddDataParameter("oeffentlich", row.Item("oeffentlich"))
                    idm.AddDataParameter("responsibles", row.Item("responsibles"))
                    idm.AddDataParameter("administrators", row.Item("administrators"))
                    idm.AddDataParameter("footers", row.Item("footers"))
                    idm.AddDataParameter("lastcheck", "01.01.2017")
                    idm.AddDataParameter("nextcheck", "31.12.2017")
                    idm.AddDataParameter("cruid", DRARALIOSecurityProvider.CurrentUser.ID)
                    idm.AddDataParameter("crdat", Now)
                    idm.PerformInsert()
                    ' The highest autoid is taken to be the definition just inserted. That holds
                    ' only if no other row enters t_umw_definitionen in between.
                    query = "select max(autoid) as newcatid from t_umw_definitionen"
                    Dim dtcatid As DataTable = m_datasource.RunQuery(query)
                    Dim newCat As Integer = dtcatid.Rows(0)("newcatid")

                    ' dt2 holds only the group groupid and dtg its subgroups. Each pair selects the
                    ' berid 130 source items filed under that group and subgroup.
                    For Each rowd1 As DataRow In dt2.Rows
                        For Each rowd2 As DataRow In dtg.Rows

                            ' Source items are berid 130 rows of the new catalog
                            ' (newCatalogidref), not of the old one.
                            query = "select * from t_umw_items where berid=130 and catalogid=" & newCatalogidref & vbNewLine
                            query &= "and catalogOid=" & rowd1.Item("autoid") & " and cataloguid= " & rowd2.Item("autoid")
                            Dim dtitems As DataTable = m_datasource.RunQuery(query)
                            For Each rowitem As DataRow In dtitems.Rows

                                Dim item As New InsertUpateManager(m_datasource, "t_umw_items")
                                item.AddDataParameter("catalogid", newCat)
                                item.AddDataParameter("catalogOid", rowd1.Item("autoid"))
                                item.AddDataParameter("catalogUID", rowd2.Item("autoid"))
                                item.AddDataParameter("berid", 230)
                                item.AddDataParameter("liegid", rowitem.Item("liegid"))
                                item.AddDataParameter("sortierung", rowitem.Item("sortierung"))
                                ' itemidref points each copy back to its berid 130 source item,
                                ' and catalogid ties it to the new definition newCat.
                                item.AddDataParameter("itemidref", rowitem.Item("autoid"))
                                item.AddDataParameter("catalogidref", newCatalogidref)
                                item.AddDataParameter("paragraph", rowitem.Item("paragraph"))
                                item.AddDataParameter("relevanteVerpflichtung", rowitem.Item("relevanteVerpflichtung"))
                                item.AddDataParameter("nr", rowitem.Item("nr"))
                                item.AddDataParameter("verpflichtungWie", rowitem.Item("verpflichtungWie"))
                                item.AddDataParameter("verantwortungsbemerkung", rowitem.Item("verantwortungsbemerkung"))

                                ' Looks up the earlier berid 230 items of the old definition that
                                ' share this sort order. Spaces are removed because the value is
                                ' spliced into the SQL unquoted: " 15" becomes 15.
                                query = "select * from t_umw_items where berid=230 and catalogid=" & row.Item("autoid") & " and sortierung=" & rowitem.Item("sortierung").ToString().Replace(" ", "")
                                Dim dtz As DataTable = m_datasource.RunQuery(query)
                                ' Deadline and reminder are fixed yyyyMMdd strings, the same for
                                ' every copied item.
                                Dim termin As String = "20171130"
                                Dim erinnerung As String = "20170930"
                                Dim zustorganisation As String = ""
                                Dim zustperson As String = ""
                                ' Takes the first non-empty verantwortung and the first non-empty
                                ' bearbeiter that contain neither of the two excluded codes. Once
                                ' a value is found, later rows do not replace it.
                                For Each rowz As DataRow In dtz.Rows

                                    If zustorganisation = String.Empty Then
                                        If Not rowz.Item("verantwortung").ToString = String.Empty Then
                                            If Not rowz.Item("verantwortung").ToString.Contains("0480819") Then
                                                If Not rowz.Item("verantwortung").ToString.Contains("0333557") Then
                                                    zustorganisation = rowz.Item("Verantwortung")
                                                End If
                                            End If
                                        End If
                                    End If

                                    If zustperson = String.Empty Then
                                        If Not rowz.Item("bearbeiter").ToString = String.Empty Then
                                            If Not rowz.Item("bearbeiter").ToString.Contains("0480819") Then
                                                If Not rowz.Item("bearbeiter").ToString.Contains("0333557") Then
                                                    zustperson = rowz.Item("bearbeiter")
                                                End If
                                            End If
                                        End If

                                    End If
                                Next
                                ' Only when the source remark contains "Dienststelle" are the
                                ' earlier values used, and they are appended with no separator:
                                ' source "A" plus earlier "B" gives "AB". Otherwise the source
                                ' values are copied unchanged.
                                If rowitem.Item("verantwortungsbemerkung").ToString.Contains("Dienststelle") Then
                                    If Not rowitem.Item("verantwortung").ToString = String.Empty Then
                                        item.AddDataParameter("verantwortung", rowitem.Item("Verantwortung") & zustorganisation)
                                    Else
                                        item.AddDataParameter("verantwortung", zustorganisation)
                                    End If

                                    If Not rowitem.Item("Bearbeiter").ToString = String.Empty Then
                                        item.AddDataParameter("bearbeiter", rowitem.Item("Bearbeiter") & zustperson)
                                    Else
                                        item.AddDataParameter("bearbeiter", zustperson)
                                    End If

                                Else
                                    item.AddDataParameter("verantwortung", rowitem.Item("verantwortung"))
                                    item.AddDataParameter("bearbeiter", rowitem.Item("bearbeiter"))
                                End If

                                item.AddDataParameter("termin", termin)
                                item.AddDataParameter("erinnerung", erinnerung)
                                ' Every copied item gets the same fixed comma-separated list of
                                ' object types.
                                item.AddDataParameter("objekttyp", "Agrarbezirksbehörde,Amtsgebäude,Bauhof,Berufsschule,Betriebswerkstätte,Bezirkshauptmannschaft,Bildungszentrum,Denkmäler und Gedenkstätten,Gästehäuser," _
& "Güterwegmeisterei,Jugend- u. Kinder-Heim, Jugendherberge,Kfz-Prüfstellen,Krankenanstalt,Kultur - sonstiges,Kunst, Kultur,Landes- u. Sonderausstellungen,Landesgesellschaften,Landesgüter," _
& "Landw. Berufs- und Fachschule,Musikschule,Öffentliche Erholungsanlagen,Oö Landesmuseen,Pflege- und Betreuungszentrum,Schulungsliegenschaft,Sonderschulen,Sonstiges,Sportstätten," _
& "Straßenmeisterei,Technische Fachschulen,Unbebaute Grundstücke,Wohnhaus")

                                item.AddDataParameter("freigegeben", rowitem.Item("freigegeben"))
                                item.PerformInsert()

                            Next
                        Next

                    Next
                    query = "select * from t_umw_items where berid=130 and catalogidref=" & newCatalogidref
                    Dim dtcatlast As DataTable = m_datasource.RunQuery(query)
                    ' After each definition's items are inserted, the items selected for the new
                    ' catalog and definition are passed one by one to UpdateItemRightsLieg with
                    ' the current user id. This happens inside the loop, once per definition.
                    Dim newlist = TORTERIO.BLL.FMUmweltRechtsregisterLayer.SelectItemsLieg(newCatalogidref, newCat, Me.m_datasource)
                    If newlist IsNot Nothing Then
                        Dim cat As TORTERIO.BLL.Uwm.CatalogItemRightsIns

                        For Each cat In newlist
                            FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(cat, m_uid, Me.m_datasource)
                        Next

                    End If
                Next

                ' Shown only after every old definition has been processed without an exception.
                MsgBox("durch")
            End If

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(UwmMain), "Fehler " & ex.Message, ex)
        End Try

    End Sub

End Class
