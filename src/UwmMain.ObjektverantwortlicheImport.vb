' Imports the checked inventory rows of the dgInv grid as object officers, and later ties the
' officers of one site to virtual persons. The menu handler derives a site id and an optional
' object id for each checked row. It gathers the matching items from a stored procedure and from
' pattern-matched t_umw_items rows, then collects the person numbers held in their verantwortung
' and bearbeiter fields. For each named person it writes T_objekt_verantwortliche rows, an active
' 'Kategorie' marker, and per-site and per-object persons with their 'Elemente' rows in
' T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE. SpeichernVirtuellePersonen reads those active rows
' for one site inside a single transaction, finds or creates "Kategorie(...)" persons, repoints
' T_OBJEKT_VERANTWORTLICHE to them and copies the virtual-person links of the previous pnr. Each
' insert in both methods is preceded by a lookup, and quoted text values pass through SqlText.
Imports TORTERIO
Imports TORTERIO.PlugInLib.PlugInManager
Imports TORTERIO.XMLStructure
Imports TORTERIO.XMLStructure.TORTERIODataSource
Imports System.Data.Common
Imports System.Data.SqlClient
Imports TORTERIO.Wpf.Common
Imports TORTERIO.BLL

Partial Public Class UwmMain

    ''' <summary>
    ''' Works through every checked row of dgInv. The handler opens no transaction of its own. An
    ''' exception at any step stops the whole loop, and the catch only reports it.
    ''' </summary>
    Private Sub ImportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportToolStripMenuItem.Click
        Try


            ' Fixed catalog id, passed both to the stored procedure and into the t_umw_items
            ' filter, so both item sources are read for the same catalog.
            Dim catalogid As Integer = 1593
            Dim ds As TORTERIODataSource = m_datasource
            ' Suffix that ends the descriptions of the persons created below.
            Dim ObjektverantwortlicherText As String = "Objektverantwortlicher"

            Dim LiegID As String = ""
            Dim ObjektID As String = ""
            Dim Anlage As String = ""

            For Each drgv As DataGridViewRow In dgInv.Rows
                ' Skips unchecked rows. Under late binding, a cell still holding Nothing also
                ' compares equal to 0 and is skipped too.
                If drgv.Cells("colSelected").Value = 0 Then Continue For
                ' The first six characters of the inventory number are the site id; a shorter
                ' number is taken whole.
                LiegID = Strings.Left(drgv.Cells(colInventarnr.Name).Value.ToString, 6)
                ObjektID = String.Empty
                ' For a longer number, the seventh character is skipped and the next three form
                ' the object id. For example, "123456-789" gives LiegID "123456" and ObjektID
                ' "789". Such a number needs at least ten characters, or Substring throws and the
                ' run ends in the catch.
                If drgv.Cells(colInventarnr.Name).Value.ToString.Length > 6 Then
                    ObjektID = drgv.Cells(colInventarnr.Name).Value.ToString.Substring(7, 3)
                End If
                Anlage = drgv.Cells(colAnlage.Name).Value
                ' The procedure receives the site id and the catalog id and returns rows whose
                ' itemid values are gathered below.
                Dim list As New List(Of DbParameter)
                list.Add(m_datasource.GetNewParameter("@rkvid", LiegID))
                list.Add(m_datasource.GetNewParameter("@catalogid", catalogid))
                Dim tl = m_datasource.ExcecuteProcedureQuery("dbo.spGetUmweltAnlagenItems", list.ToArray)

                ' Builds the comma list for the IN clause. Itemids 5 and 9 give "5,9,", which
                ' TrimEnd turns into "5,9". The values go into the SQL as they stand, unquoted.
                Dim ls As String = ""
                For Each tr As DataRow In tl.Rows
                    ls &= tr("itemid") & ","
                Next

                ls = ls.TrimEnd(",")
                Dim subsql As String = ""
                ' Selects the items of berid 130 and this catalog whose liegid contains the site
                ' id (or site-object id), or whose objekttyp contains the Anlage text.
                If ObjektID <> String.Empty Then
                    subsql = "select * from t_umw_items where berid =130 and  " & _
                    " CatalogID=" & catalogid & " and (liegid like '%" & SqlText(LiegID) & "%' or liegid like '%" & SqlText(LiegID) & "-" & SqlText(ObjektID) & "%' or objekttyp like '%" & SqlText(Anlage) & "%')" & vbCrLf
                Else
                    subsql = "select * from t_umw_items where berid =130 and  " & _
                    " CatalogID=" & catalogid & " and (liegid like '%" & SqlText(LiegID) & "%' or liegid like '%" & SqlText(LiegID) & "%' or objekttyp like '%" & SqlText(Anlage) & "%')" & vbCrLf
                End If
                ' UNION without ALL drops duplicate rows. The status filter applies only to the
                ' items the procedure returned, not to the pattern matches. An empty list is skipped.
                If ls <> String.Empty Then
                    subsql &= "union select * from t_umw_items where autoid in (" & ls & ")  and (status is null or status <> 'del')"
                End If
                ' The combined query returns each matching item once. Its verantwortung and
                ' bearbeiter fields feed the person list.
                Dim tl2 = m_datasource.RunQuery(subsql)

                ' Both fields hold semicolon-separated person numbers. Empty pieces, such as those
                ' from a trailing ';', are dropped. personen keeps each number once, in order of
                ' first appearance, so each person is handled once per grid row.
                Dim personen As New List(Of String)
                For Each tr As DataRow In tl2.Rows
                    Dim p() = tr("verantwortung").ToString.Split(";")
                    For Each st As String In p
                        If st <> String.Empty Then
                            If Not personen.Contains(st) Then
                                personen.Add(st)
                            End If

                        End If
                    Next
                    p = tr("bearbeiter").ToString.Split(";")
                    For Each st As String In p
                        If st <> String.Empty Then
                            If Not personen.Contains(st) Then
                                personen.Add(st)
                            End If
                        End If
                    Next
                Next
                ' Rows(0) requires the number to exist in t_fms_person; otherwise the run stops in
                ' the catch. The person's vnam becomes Name, the key for every row written below.
                For Each pnr In personen
                    Dim Sql = "select * from t_fms_person where pnr = '" & SqlText(pnr) & "'"
                    Dim tl3 = m_datasource.RunQuery(Sql)
                    Dim tr2 As DataRow = tl3.Rows(0)
                    Dim Name As String = tr2("vnam")

                    ' A person with an empty vnam is skipped entirely, so no rows of any kind are
                    ' written for them.
                    If Name = String.Empty Then
                        Continue For
                    End If

                    ' With an object id the officer is also registered under "site-object". The
                    ' site-level row below is written in every case. Each row is written only once.
                    If ObjektID <> String.Empty AndAlso ds.RunQuery("select * from T_objekt_verantwortliche where rkvid=@rkvid and kategorie=@kategorie", New DbParameter() {ds.GetNewParameter("@rkvid", LiegID & "-" & ObjektID), ds.GetNewParameter("@kategorie", Name)}).Rows.Count = 0 Then
                        Dim create_objekt_verantwortliche As BLL.InsertUpateManager = New InsertUpateManager(ds, "T_objekt_verantwortliche")
                        If ObjektID <> String.Empty Then
                            create_objekt_verantwortliche.AddDataParameter("rkvid", LiegID & "-" & ObjektID)
                        Else
                            create_objekt_verantwortliche.AddDataParameter("rkvid", LiegID)
                        End If
                        create_objekt_verantwortliche.AddDataParameter("kategorie", Name)
                        create_objekt_verantwortliche.AddDataParameter("beschreibung", Name)
                        ' These T_objekt_verantwortliche rows carry the fixed creator id 509. The
                        ' T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE rows below take the logged-in
                        ' user's ID instead.
                        create_objekt_verantwortliche.AddDataParameter("cruid", 509)
                        create_objekt_verantwortliche.AddDataParameter("crdat", Now())
                        create_objekt_verantwortliche.PerformInsert()
                    End If

                    If ds.RunQuery("select * from T_objekt_verantwortliche where rkvid=@rkvid and kategorie=@kategorie", New DbParameter() {ds.GetNewParameter("@rkvid", LiegID), ds.GetNewParameter("@kategorie", Name)}).Rows.Count = 0 Then
                        Dim create_objekt_verantwortliche2 As BLL.InsertUpateManager = New InsertUpateManager(ds, "T_objekt_verantwortliche")
                        create_objekt_verantwortliche2.AddDataParameter("rkvid", LiegID)
                        create_objekt_verantwortliche2.AddDataParameter("kategorie", Name)
                        create_objekt_verantwortliche2.AddDataParameter("beschreibung", Name)
                        create_objekt_verantwortliche2.AddDataParameter("cruid", 509)
                        create_objekt_verantwortliche2.AddDataParameter("crdat", Now())
                        create_objekt_verantwortliche2.PerformInsert()
                    End If

                    'UWM KATEGORIEN START

                    Dim SqlKategorie As String = "select * from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE " & _
                                       " where unterscheidung='Kategorie' and kategorie='" & SqlText(Name) & "'"
                    ' One 'Kategorie' row exists per Name, independent of site. A new row is
                    ' created active; an existing one is set back to aktiv=1 with change user and
                    ' date. SpeichernVirtuellePersonen reads only rows with aktiv=1.
                    Dim DataKategorie As DataTable = ds.RunQuery(SqlKategorie)

                    If DataKategorie.Rows.Count() = 0 Then

                        Dim create_manager As BLL.InsertUpateManager = New InsertUpateManager(ds, "T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE ")
                        create_manager.AddDataParameter("kategorie", Name)
                        create_manager.AddDataParameter("unterscheidung", "Kategorie")

                        create_manager.AddDataParameter("aktiv", 1)
                        create_manager.AddDataParameter("cruid", ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                        create_manager.AddDataParameter("crdat", Now())
                        create_manager.PerformInsert()

                    Else
                        Dim update_manager As BLL.InsertUpateManager = New InsertUpateManager(ds, "T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE ")

                        update_manager.AddDataParameter("aktiv", 1)
                        update_manager.AddDataParameter("chuid", ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                        update_manager.AddDataParameter("chdat", Now())

                        update_manager.AddWhereParameter("unterscheidung", "Kategorie")
                        update_manager.AddWhereParameter("kategorie", Name)

                        update_manager.PerformUpdate()

                    End If

                    'UWM KATEGORIEN ENDE

                    'UWM ELEMENTE RECHTS AUTOMATISCH ANGELEGT START
                    Dim SqlRechts As String = "select * from t_fms_person where perstype=" & PersonenTyp.GEMEINDE_RECHT_ORGANISATION & _
                                       " and vnam='" & SqlText(Name) & "' and dort='" & SqlText(LiegID) & "'"
                    ' Looks up the site-level person of type GEMEINDE_RECHT_ORGANISATION named
                    ' Name whose dort is the site id.
                    Dim DataRechts As DataTable = ds.RunQuery(SqlRechts)
                    ' The site data needs at least one row, because the new person's description
                    ' starts with its Wirtschaftskoerper value read from Rows(0).
                    Dim DataAdresse As DataTable = BLL.FMLiegenschaftsLayer.GetLiegDatenByLIEGID(ds, LiegID)
                    ' A new number is drawn before the lookup result is checked. It is kept only
                    ' when no matching person exists; otherwise the existing person's pnr replaces
                    ' it.
                    Dim NewAdressPNR As String = BLL.FMPerson.GetNextPNR(ds, True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)
                    If DataRechts.Rows.Count() = 0 Then
                        ISH.BLL.FMPerson.InsertPerson(ds, NewAdressPNR,
                                                          Name, _
                                                          DataAdresse.Rows(0)("Wirtschaftskoerper") & " - " & ObjektverantwortlicherText, _
                                                         1,
                                                          True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)
                        ' InsertPerson is not given the site id, so dort is set by a separate
                        ' update. The lookup above finds the person on later runs only through
                        ' this dort value.
                        Dim sqlupdate As String = "update t_fms_person set dort='" & SqlText(LiegID) & "' where pnr='" & SqlText(NewAdressPNR) & "'"
                        ds.ExcecuteNonQuery(sqlupdate)
                    Else
                        NewAdressPNR = DataRechts.Rows(0)("pnr")
                    End If

                    Dim SqlRechtsT_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE As String = "select * from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE " & _
                                       " where unterscheidung='Elemente' and kategorie='" & SqlText(Name) & "' and lieg_id='" & SqlText(LiegID) & "'"
                    Dim DataRechtsT_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE As DataTable = ds.RunQuery(SqlRechtsT_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE)

                    ' Neither this lookup nor the update below filters on obj_id. Existing
                    ' object-level rows of the same site and Name therefore count as a match and
                    ' are reactivated together with the site row.
                    If DataRechtsT_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE.Rows.Count() = 0 Then

                        Dim create_manager As BLL.InsertUpateManager = New InsertUpateManager(ds, "T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE ")
                        create_manager.AddDataParameter("kategorie", Name)
                        create_manager.AddDataParameter("unterscheidung", "Elemente")

                        create_manager.AddDataParameter("lieg_id", LiegID)

                        create_manager.AddDataParameter("aktiv", 1)
                        create_manager.AddDataParameter("cruid", ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                        create_manager.AddDataParameter("crdat", Now())

                        ' refpnr ties the row to the person found or created above. It is set only
                        ' on insert; the update path keeps the existing refpnr and only
                        ' reactivates the row.
                        create_manager.AddDataParameter("refpnr", NewAdressPNR)
                        create_manager.PerformInsert()

                    Else
                        Dim update_manager As BLL.InsertUpateManager = New InsertUpateManager(ds, "T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE ")

                        update_manager.AddDataParameter("aktiv", 1)
                        update_manager.AddDataParameter("chuid", ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                        update_manager.AddDataParameter("chdat", Now())

                        update_manager.AddWhereParameter("lieg_id", LiegID)
                        update_manager.AddWhereParameter("unterscheidung", "Elemente")
                        update_manager.AddWhereParameter("kategorie", Name)

                        update_manager.PerformUpdate()

                    End If

                    'UWM ELEMENTE RECHTS AUTOMATISCH ANGELEGT ENDE

                    'UWM OBJEKTE RECHTS AUTOMATISCH ANGELEGT START

                    If ObjektID <> String.Empty Then
                        Dim SqlRechts2 As String = "select * from t_fms_person where perstype=" & PersonenTyp.GEMEINDE_RECHT_ORGANISATION & _
                                           " and vnam='" & SqlText(Name) & "' and dort='" & SqlText(LiegID) & "-" & SqlText(ObjektID) & "'"
                        Dim DataRechts2 As DataTable = ds.RunQuery(SqlRechts2)
                        ' The object's name, read with the site-object id, sits between the
                        ' Wirtschaftskoerper value and the suffix in the new person's description.
                        Dim Objektname As String = ISH.BLL.FMObjektLayer.GetObjektDaten(ds, LiegID & "-" & ObjektID, False)
                        Dim NewAdressPNR2 As String = BLL.FMPerson.GetNextPNR(ds, True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)
                        If DataRechts2.Rows.Count() = 0 Then
                            ISH.BLL.FMPerson.InsertPerson(ds, NewAdressPNR2,
                                                               Name, _
                                                               DataAdresse.Rows(0)("Wirtschaftskoerper") & " - " & Objektname & " - " & ObjektverantwortlicherText, _
                                                              1,
                                                               True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)

                            Dim sqlupdate As String = "update t_fms_person set dort='" & SqlText(LiegID) & "-" & SqlText(ObjektID) & "' where pnr='" & SqlText(NewAdressPNR2) & "'"
                            ds.ExcecuteNonQuery(sqlupdate)
                        Else
                            NewAdressPNR2 = DataRechts2.Rows(0)("PNR")
                        End If

                        ' Unlike the site-level lookup, this one also filters on obj_id, so it
                        ' matches only this object's row.
                        Dim SqlRechtsT_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE2 As String = "select * from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE " & _
                                           " where unterscheidung='Elemente' and kategorie='" & SqlText(Name) & "' and lieg_id='" & SqlText(LiegID) & "' and obj_id='" & SqlText(ObjektID) & "'"
                        Dim DataRechtsT_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE2 As DataTable = ds.RunQuery(SqlRechtsT_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE2)

                        If DataRechtsT_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE2.Rows.Count() = 0 Then

                            Dim create_manager As BLL.InsertUpateManager = New InsertUpateManager(ds, "T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE ")
                            create_manager.AddDataParameter("kategorie", Name)
                            create_manager.AddDataParameter("unterscheidung", "Elemente")

                            create_manager.AddDataParameter("lieg_id", LiegID)
                            create_manager.AddDataParameter("obj_id", ObjektID)


                            create_manager.AddDataParameter("aktiv", 1)
                            create_manager.AddDataParameter("cruid", ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                            create_manager.AddDataParameter("crdat", Now())

                            create_manager.AddDataParameter("refpnr", NewAdressPNR2)
                            create_manager.PerformInsert()

                        Else
                            Dim update_manager As BLL.InsertUpateManager = New InsertUpateManager(ds, "T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE ")


                            update_manager.AddDataParameter("aktiv", 1)
                            update_manager.AddDataParameter("chuid", ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                            update_manager.AddDataParameter("chdat", Now())

                            update_manager.AddWhereParameter("lieg_id", LiegID)
                            update_manager.AddWhereParameter("obj_id", ObjektID)
                            update_manager.AddWhereParameter("unterscheidung", "Elemente")
                            update_manager.AddWhereParameter("kategorie", Name)


                            update_manager.PerformUpdate()

                        End If


                        'UWM OBJEKTE RECHTS AUTOMATISCH ANGELEGT ENDE
                    End If
                Next

            Next


            ' Shown once the loop ends, whatever the number of rows processed, including when none
            ' were checked.
            MsgBox("Objektverantwortliche wurde erfolgreich angelegt", vbInformation)

        Catch ex As Exception
            ' Any exception, including a missing row read through Rows(0), ends the whole import
            ' here. The message shows the exception text.
            LogHandler.ShowError(GetType(UwmMain), "Fehler " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles one site: tLiegIDRechts selects both the 'Elemente' rows and the
    ''' T_OBJEKT_VERANTWORTLICHE rows to repoint. All work goes through ds inside one transaction,
    ''' so a failure at any step rolls back the whole run.
    ''' </summary>
    Private Sub SpeichernVirtuellePersonen(ByVal tcatalogid As Integer, ByVal tLiegIDRechts As String)
        Dim ds As TORTERIODataSource = m_datasource
        Dim msg As String = ""
        Dim ObjektverantwortlicherText As String = "Objektverantwortlicher"


        Try
            ds.BeginTransaction()
            Dim Sql As String = "select * from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE " & _
                " where aktiv=1 and unterscheidung='Kategorie'"

            ' Pass 1 covers every active 'Kategorie' row, not only this site's. Each gets a person
            ' named "Kategorie(<kategorie>)" of type GEMEINDE_RECHT_ORGANISATION, created only
            ' when FMSPersonExists returns False for that name and the suffix text.
            Dim tl = ds.RunQuery(Sql)
            For Each tr2 As DataRow In tl.Rows
                Dim Objektverantwortlicher As String = "Kategorie(" & tr2("Kategorie") & ")"
                If ISH.BLL.FMPerson.FMSPersonExists(ds, ObjektverantwortlicherText, Objektverantwortlicher, PersonenTyp.GEMEINDE_RECHT_ORGANISATION) = False Then
                    Dim NewRefPNR As String = ISH.BLL.FMPerson.GetNextPNR(ds, True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)
                    ISH.BLL.FMPerson.InsertPerson(ds, NewRefPNR, Objektverantwortlicher, ObjektverantwortlicherText, 1, True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)

                End If
            Next


            ' Pass 2 handles the site-level rows: active 'Elemente' rows of this site that have no
            ' obj_id. Each gets a person named "Kategorie(<kategorie>)" whose dort is the site id,
            ' found or created.
            Dim sqlUMW As String = "select * from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE " & _
             " where  aktiv=1 and  unterscheidung='Elemente' and lieg_id='" & SqlText(tLiegIDRechts) & "'" & vbCrLf
            sqlUMW += "and obj_id is null"

            Dim tl1 = ds.RunQuery(sqlUMW)
            For Each tr2 As DataRow In tl1.Rows
                Dim Objektverantwortlicher As String = "Kategorie(" & tr2("Kategorie") & ")"
                Dim lieg_id As String = tr2("Lieg_id")
                Dim theData As DataTable = FMLiegenschaftsLayer.GetLiegDatenByLIEGID(ds, lieg_id)

                ' A number is drawn on every iteration. It is used only when the person is
                ' created; otherwise it is overwritten with the existing pnr.
                Dim NewRefPNR As String = ISH.BLL.FMPerson.GetNextPNR(ds, True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)


                ' After the insert, dort is set separately, because both this check and the else
                ' branch find the person by dort, vnam and perstype.
                If Me.FMSPersonExistsVirtuelleAutomAnlage(ds, lieg_id, Objektverantwortlicher) = False Then

                    ISH.BLL.FMPerson.InsertPerson(ds, NewRefPNR,
                                                      Objektverantwortlicher, _
                                                      theData.Rows(0)("Wirtschaftskoerper") & " - " & ObjektverantwortlicherText, _
                                                     1,
                                                      True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)
                    Dim sqlupdate As String = "update t_fms_person set dort='" & SqlText(lieg_id) & "' where pnr='" & SqlText(NewRefPNR) & "'"
                    ds.ExcecuteNonQuery(sqlupdate)

                Else
                    Dim Sql2 As String = "select * from t_fms_person" & vbCrLf
                    Sql2 += "where dort = '" & SqlText(lieg_id) & "'" & vbCrLf
                    Sql2 += "and vnam='" & SqlText(Objektverantwortlicher) & "'" & vbCrLf
                    Sql2 += "and perstype=" & PersonenTyp.GEMEINDE_RECHT_ORGANISATION
                    Dim tl3 = ds.RunQuery(Sql2)
                    NewRefPNR = tl3.Rows(0)("pnr")
                End If

                ' Rows(0) requires a T_OBJEKT_VERANTWORTLICHE row for this site and kategorie,
                ' which the import writes with Name as kategorie. Its current pnr is kept as
                ' pnralt before it is overwritten, because the links of that old pnr are copied
                ' below.
                Dim Sql22 = "select * from T_OBJEKT_VERANTWORTLICHE where  rkvid='" & SqlText(tLiegIDRechts) & "' and kategorie='" & SqlText(tr2("Kategorie")) & "'"
                Dim data2 As DataTable = ds.RunQuery(Sql22)
                Dim pnralt As String = data2.Rows(0)("pnr")

                ' Repoints every T_OBJEKT_VERANTWORTLICHE row of this site and kategorie to the
                ' person found or created above.
                Dim SqlOV As String = "update T_OBJEKT_VERANTWORTLICHE set pnr='" & SqlText(NewRefPNR) & "' where     rkvid='" & SqlText(tLiegIDRechts) & "'  and kategorie='" & SqlText(tr2("Kategorie")) & "'"
                ds.ExcecuteNonQuery(SqlOV)

                ' Semicolons are stripped from the old pnr before it is matched against refpnr, so
                ' "4711;" is looked up as "4711". Each zuwpnr linked to the old pnr is then linked
                ' to the new one, unless that pair already exists, so rerunning adds no
                ' duplicates.
                Dim sqlVirtuellevorhanden = "select * from t_fms_person_virtuelle where refpnr='" & SqlText(pnralt.ToString.Replace(";", "")) & "'"
                Dim AnlegenVirtuelle As DataTable = ds.RunQuery(sqlVirtuellevorhanden)
                For Each drow As DataRow In AnlegenVirtuelle.Rows
                    Dim sqlvorhanden2 As String = "select * from t_fms_person_virtuelle where refpnr='" & SqlText(NewRefPNR) & "' and zuwPNR='" & SqlText(drow("zuwpnr")) & "'"
                    Dim data As DataTable = ds.RunQuery(sqlvorhanden2)
                    If data.Rows.Count() = 0 Then
                        ISH.BLL.FMPersonVirtuelle.InsertVirtuellePerson(ds, NewRefPNR, drow("zuwpnr"), ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                    End If
                Next

            Next

            ' Pass 3 repeats pass 2 for object-level rows, but only for object id '001'. The
            ' query, the person's dort "<site>-001" and the repointed rkvid "<site>-001" all refer
            ' to that one object.
            Dim sqlUMW2 As String = "select * from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE " & _
            " where  aktiv=1 and  unterscheidung='Elemente' and lieg_id='" & SqlText(tLiegIDRechts) & "' and obj_id='001'" & vbCrLf
            sqlUMW2 += "and obj_id is not null"

            Dim tl12 = ds.RunQuery(sqlUMW2)
            For Each tr2 As DataRow In tl12.Rows
                Dim Objektverantwortlicher As String = "Kategorie(" & tr2("Kategorie") & ")"
                Dim lieg_id As String = tr2("Lieg_id")
                Dim obj_id As String = tr2("obj_id")

                Dim theData As DataTable = FMLiegenschaftsLayer.GetLiegDatenByLIEGID(ds, lieg_id)
                ' The object name goes into the new person's description, between the
                ' Wirtschaftskoerper value and the suffix.
                Dim Objektname As String = FMObjektLayer.GetObjektDaten(ds, lieg_id & "-" & obj_id, False)
                Dim NewRefPNR As String = ISH.BLL.FMPerson.GetNextPNR(ds, True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)


                If Me.FMSPersonExistsVirtuelleAutomAnlage(ds, lieg_id & "-" & obj_id, Objektverantwortlicher) = False Then

                    ISH.BLL.FMPerson.InsertPerson(ds, NewRefPNR,
                                                      Objektverantwortlicher, _
                                                      theData.Rows(0)("Wirtschaftskoerper") & " - " & Objektname & " - " & ObjektverantwortlicherText, _
                                                     1,
                                                      True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)
                    Dim sqlupdate As String = "update t_fms_person set dort='" & SqlText(lieg_id) & "-" & SqlText(obj_id) & "' where pnr='" & SqlText(NewRefPNR) & "'"
                    ds.ExcecuteNonQuery(sqlupdate)

                Else
                    ' As at site level, the existing person's pnr is read back.
                    NewRefPNR = ds.RunQuery("select * from t_fms_person where dort=@dort and vnam=@vnam and perstype=" & PersonenTyp.GEMEINDE_RECHT_ORGANISATION, New DbParameter() {ds.GetNewParameter("@dort", lieg_id & "-" & obj_id), ds.GetNewParameter("@vnam", Objektverantwortlicher)}).Rows(0)("pnr")
                End If

                Dim Sql22 = "select * from T_OBJEKT_VERANTWORTLICHE where  rkvid='" & SqlText(tLiegIDRechts) & "-001' and kategorie='" & SqlText(tr2("Kategorie")) & "'"
                Dim data2 As DataTable = ds.RunQuery(Sql22)
                Dim pnralt As String = data2.Rows(0)("pnr")

                Dim SqlOV As String = "update T_OBJEKT_VERANTWORTLICHE set pnr='" & SqlText(NewRefPNR) & "' where   rkvid='" & SqlText(tLiegIDRechts) & "-001' and kategorie='" & SqlText(tr2("Kategorie")) & "'"
                ds.ExcecuteNonQuery(SqlOV)

                Dim sqlVirtuellevorhanden = "select * from t_fms_person_virtuelle where refpnr='" & SqlText(pnralt.ToString.Replace(";", "")) & "'"
                Dim AnlegenVirtuelle As DataTable = ds.RunQuery(sqlVirtuellevorhanden)
                For Each drow As DataRow In AnlegenVirtuelle.Rows
                    Dim sqlvorhanden2 As String = "select * from t_fms_person_virtuelle where refpnr='" & SqlText(NewRefPNR) & "' and zuwPNR='" & SqlText(drow("zuwpnr")) & "'"
                    Dim data As DataTable = ds.RunQuery(sqlvorhanden2)
                    If data.Rows.Count() = 0 Then
                        ISH.BLL.FMPersonVirtuelle.InsertVirtuellePerson(ds, NewRefPNR, drow("zuwpnr"), ISH.PlugInLib.PlugInManager.Instance.SecurityProvider.CurrentUser.ID)
                    End If
                Next

            Next

            If msg <> String.Empty Then
                MsgBox("Virtuelle Personen angelegt")
            End If

            ' Commits only after all three passes. The catch rolls back everything done since
            ' BeginTransaction and then reports the error.
            ds.CommitTransaction()
        Catch ex As Exception
            ds.RollbackTransaction()
            LogHandler.ShowError(GetType(UwmMain), "Fehler beim Speichern der Virtuellen " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one person of type GEMEINDE_RECHT_ORGANISATION has this dort and
    ''' vnam. Callers pass a site id or site-object id with the "Kategorie(...)" name, the same
    ''' values they write after InsertPerson.
    ''' </summary>
    Private Function FMSPersonExistsVirtuelleAutomAnlage(ds As TORTERIODataSource, rkvid As String, Kategorie As String) As Boolean
        Dim Sql2 As String = "select * from t_fms_person" & vbCrLf
        Sql2 += "where dort = '" & SqlText(rkvid) & "'" & vbCrLf
        Sql2 += "and vnam='" & SqlText(Kategorie) & "'" & vbCrLf
        Sql2 += "and perstype=" & PersonenTyp.GEMEINDE_RECHT_ORGANISATION
        Dim tl3 = ds.RunQuery(Sql2)
        If tl3.Rows.Count = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Prepares a value for a single-quoted SQL literal by doubling each quote, so it's becomes
    ''' it''s. Convert.ToString turns Nothing and DBNull into an empty string. Nothing else is
    ''' escaped, so a % or _ in a value still acts as a wildcard in the LIKE patterns.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

End Class
