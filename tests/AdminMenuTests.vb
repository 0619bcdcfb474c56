''' <summary>Issue 7: the administration menu (Verwaltung) of UwmMain, clicked as the host loads the plug-in.</summary>
<Collection("UI")>
Public Class AdminMenuTests
    ''' <summary>Ticks a row of the site list in its check column, as a user clicks it.</summary>
    Private Shared Sub Mark(ByVal uwm As GarlaRen.UwmMain, ByVal rkvId As String)
        ClickCell(uwm.dgInv, RowIndex(uwm.dgInv, uwm.colInventarnr.Name, rkvId), uwm.colSelected.Name)
    End Sub

    Private Shared Function Value(ByVal sql As String) As String
        Return Convert.ToString(Query(sql).Rows(0)(0))
    End Function

    ''' <summary>The rows the jobs write, as text, to see that nothing changed.</summary>
    Private Shared Function Snapshot() As String
        Dim text As New Text.StringBuilder()
        For Each statement In {"select * from t_umw_items order by autoid", "select * from t_umw_items_quittiert order by autoid", "select * from t_modul_texte order by schluessel"}
            For Each r As DataRow In Query(statement).Rows
                text.AppendLine(String.Join("|", r.ItemArray.Select(Function(o) Convert.ToString(o))))
            Next
        Next
        Return text.ToString()
    End Function

    ''' <summary>Picks the person with the given number in the person selector (a plain form) that the action opens.</summary>
    Private Shared Sub PickingPerson(ByVal pnr As String, ByVal action As Action)
        Driving(Of Form)(action,
                         Sub(f)
                             Dim list = f.Controls.OfType(Of CheckedListBox)().Single()
                             list.SetItemChecked(list.Items.Cast(Of Object)().ToList().FindIndex(Function(i) CStr(i).Contains("(" & pnr & ")")), True)
                             f.DialogResult = DialogResult.OK
                         End Sub)
    End Sub

    Private Shared Function OpenAktivePersonen(ByVal uwm As GarlaRen.UwmMain) As GarlaRen.FAktivePersonen
        uwm.cmnuAktivePers.PerformClick()
        Pump()
        Return Application.OpenForms.OfType(Of GarlaRen.FAktivePersonen)().Single()
    End Function

    <Fact>
    Public Sub BezeichnungenAnpassenSavesTheCaptionsAndThePluginShowsThem()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            Driving(Of GarlaRen.FBeschreibungen)(Sub() uwm.cmsBezeichnungAnpassen.PerformClick(),
                                                 Sub(fb)
                                                     Assert.Equal("Rechtsregister", fb.tbRechtsregister.Text)
                                                     fb.tbRechtsregister.Text = "Rechtskataster"
                                                     fb.tbPlugInUeberschrift.Text = "Umwelt"
                                                     fb.cmdSave.PerformClick()
                                                 End Sub)
            Assert.Equal("Rechtskataster", Value("select text from t_modul_texte where schluessel = 'Rechtsregister'"))
            Assert.Equal("Umwelt", Value("select text from t_modul_texte where schluessel = 'PlugInUeberschrift'"))
            Assert.Equal("Kataloge", Value("select text from t_modul_texte where schluessel = 'KatalogUeberschrift'"))
            Assert.Equal("Rechtskataster", GarlaRen.UwmMain.p_Rechtsregister)
            Assert.Equal("Umwelt", form.Tabs.TabPages(0).Text)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub KorrekturQuittierungClosesFullyAcknowledgedItemsAndReopensTheOthers()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' Item 200 (editors 1000001 and 1000002) gets its second acknowledgement; item 201 is closed
            ' though nobody acknowledged it.
            Query("insert into t_umw_items_quittiert (itemautoid, pnr, cruid, crdat) values (200, '1000001', 1, '2024-04-02 08:00')")
            Query("update t_umw_items set quittiert = 1, durchgefuehrt = '20240101', ueberpruefungabgeschlossen = 'Ja' where autoid in (201, 204)")
            Mark(uwm, "100001")
            Dim msgs = Answering(Sub() uwm.cmsKorrQuittierung.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal("Abgleich durchgeführt", msgs.Last())
            Assert.Equal("20240402|Ja|1", Value("select durchgefuehrt || '|' || ueberpruefungabgeschlossen || '|' || quittiert from t_umw_items where autoid = 200"))
            Assert.Equal("||0", Value("select durchgefuehrt || '|' || ueberpruefungabgeschlossen || '|' || quittiert from t_umw_items where autoid = 201"))
            ' Item 204 belongs to the unmarked object 100001-001.
            Assert.Equal("20240101|Ja|1", Value("select durchgefuehrt || '|' || ueberpruefungabgeschlossen || '|' || quittiert from t_umw_items where autoid = 204"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub QuittiertBereinigenKeepsTheFirstAcknowledgementOfEachItemAndPerson()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            Query("insert into t_umw_items_quittiert (itemautoid, pnr, cruid, crdat) values (200, '1000002', 1, '2024-05-01 08:00')")
            Dim msgs = Answering(Sub() uwm.cmnuQuittiertBereinigen.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal("durch", msgs.Last())
            Assert.Equal("200|1000002|2024-03-01;203|1000003|2024-03-15",
                         Value("select string_agg(itemautoid || '|' || pnr || '|' || to_char(crdat, 'YYYY-MM-DD'), ';' order by itemautoid) from t_umw_items_quittiert"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BearbeiterBereinigenDeletesAcknowledgementsOfPersonsNoLongerEditors()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            Query("insert into t_umw_items_quittiert (itemautoid, pnr, cruid, crdat) values (201, '1000003', 1, '2024-05-01 08:00'), (201, '1000004', 1, '2024-05-01 08:00')")
            Answering(Sub() uwm.cmnBearbeiterBereinigen.PerformClick(), DialogResult.Yes)
            Assert.Equal("200|1000002;201|1000004;203|1000003", Value("select string_agg(itemautoid || '|' || pnr, ';' order by itemautoid) from t_umw_items_quittiert"))
            Assert.Equal("1", Value("select count(*) from t_log_sql where beschreibung = 'quittierung wird korrigiert'"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BereinigungDoppelteEintraegeRemovesRepeatedPersons()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            Query("update t_umw_items set bearbeiter = '1000002;1000004;1000002;', verantwortung = '1000001;;1000001' where autoid = 201")
            Dim msgs = Answering(Sub() uwm.DRARALIOBereinigungBearbeiterToolStripMenuItem.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal("Update der Personen erfolgreich", msgs.Last())
            Assert.Equal("1000002;1000004;|1000001;", Value("select bearbeiter || '|' || verantwortung from t_umw_items where autoid = 201"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DatenAktualisierenGivesTheMarkedSitesItemsTheSitePersonsOfTheCategory()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            uwm.cmbKataloge.SelectedIndex = uwm.cmbKataloge.FindStringExact("Rechtsregister Abfall")
            Mark(uwm, "100001")
            Dim msgs = Answering(Sub() uwm.DatenAktualisierenToolStripMenuItem.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal("Das Update der Personen war erfolgreich", msgs.Last())
            ' Item 202 copies definition item 102, whose virtual person 9000001 ("Abfallbeauftragter")
            ' stands at site 100001 for 1000003.
            Assert.Equal("1000003|1000003;", Value("select verantwortung || '|' || bearbeiter from t_umw_items where autoid = 202"))
            ' Site 100002 is not marked.
            Assert.Equal("1000002;|1000003;", Value("select verantwortung || '|' || bearbeiter from t_umw_items where autoid = 203"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DatenAktualisierenTakesNoOtherSitesPersonForASiteWithoutAssignment()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' Anna Huber (1000002) stands for the category "Abfallbeauftragter" at 100001-001 only; the
            ' category has no row without site, and site 100002 has none of its own.
            Query("delete from t_fms_person_virtuelle_automatische_anlage where autoid = 1")
            Query("update t_umw_items set verantwortung = '1000002;' where autoid = 100")
            uwm.cmbKataloge.SelectedIndex = uwm.cmbKataloge.FindStringExact("Rechtsregister Abfall")
            Mark(uwm, "100002")
            Answering(Sub() uwm.DatenAktualisierenToolStripMenuItem.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal("1000002;", Value("select verantwortung from t_umw_items where autoid = 203"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DatenAktualisierenListsEachProcessorOnce()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            uwm.cmbKataloge.SelectedIndex = uwm.cmbKataloge.FindStringExact("Rechtsregister Abfall")
            Mark(uwm, "100002")
            Answering(Sub() uwm.DatenAktualisierenToolStripMenuItem.PerformClick(), DialogResult.Yes, DialogResult.OK)
            ' Anna Huber (1000002) resolves through the category to 1000002 and 1000003; 1000003 also
            ' acknowledged item 203.
            Assert.Equal("1000002;1000003;", Value("select bearbeiter from t_umw_items where autoid = 203"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnlagenSynchronisierenAddsTheMissingPlantItemsToTheMarkedSitesRegister()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            Mark(uwm, "100002")
            For i = 1 To 2
                Dim msgs = Answering(Sub() uwm.cmnuAnlagenSynch.PerformClick(), DialogResult.Yes, DialogResult.OK)
                Assert.Equal("Umweltdaten synchronisiert (Anlagenmanagement)", msgs.Last())
            Next
            ' Definition item 102 comes from the plant management and names no site; the second run adds nothing.
            Assert.Equal("100,102", Value("select string_agg(itemidref::text, ',' order by itemidref) from t_umw_items where berid = 230 and catalogid = 21"))
            Assert.Equal("100002|§ 4 AVV|1", Value("select liegid || '|' || paragraph || '|' || fromanlagen from t_umw_items where catalogid = 21 and itemidref = 102"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ObjektverantwortlicheImportWritesThePersonsOfASiteWithoutPlantItems()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' The hidden migration works on definition 1593: site 100002 gets an item there, none from the plant management.
            Query("insert into t_umw_items (berid, catalogid, catalogidref, nr, verantwortung, bearbeiter, freigegeben, fromanlagen, liegid) values (130, 1593, 1593, '1', '1000002;', '1000003;', 1, 0, '100002')")
            Mark(uwm, "100002")
            uwm.ImportToolStripMenuItem.Visible = True
            uwm.ImportToolStripMenuItem.Enabled = True
            Assert.Equal({"Objektverantwortliche wurde erfolgreich angelegt"}, Answering(Sub() uwm.ImportToolStripMenuItem.PerformClick()).ToArray())
            Assert.Equal("Anna,Karl", Value("select string_agg(kategorie, ',' order by kategorie) from t_objekt_verantwortliche where rkvid = '100002'"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ObjektverantwortlicheImportRunTwiceWritesEachOfficerOnce()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            Query("insert into t_umw_items (berid, catalogid, catalogidref, nr, verantwortung, bearbeiter, freigegeben, fromanlagen, liegid) values (130, 1593, 1593, '1', '1000002;', '1000003;', 1, 0, '100001-001')")
            Mark(uwm, "100001-001")
            uwm.ImportToolStripMenuItem.Visible = True
            uwm.ImportToolStripMenuItem.Enabled = True
            For i = 1 To 2
                Assert.Equal({"Objektverantwortliche wurde erfolgreich angelegt"}, Answering(Sub() uwm.ImportToolStripMenuItem.PerformClick()).ToArray())
            Next
            Assert.Equal("100001:Anna,100001:Karl,100001-001:Anna,100001-001:Karl",
                         Value("select string_agg(rkvid || ':' || kategorie, ',' order by rkvid, kategorie) from t_objekt_verantwortliche where kategorie in ('Anna', 'Karl')"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub UmwandlungVpAufVpaReplacesOnlyTheWholePersonNumber()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' Function number 77 becomes the category person 9000002; 1077 is another person.
            Query("insert into t_fms_person (pnr, ident, vnam, fnam, perstype) values ('77', 'Funktion Abfall', 'Funktion', 'Abfall', 11000)")
            Query("insert into t_umw_items (berid, catalogid, catalogidref, nr, verantwortung, bearbeiter) values (230, 1593, 1593, '1', '77;1077;', '1077;77')")
            uwm.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.Visible = True
            uwm.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.Enabled = True
            Assert.Equal({"Durch"}, Answering(Sub() uwm.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.PerformClick()).ToArray())
            Assert.Equal("Kategorie(Abfall)", Value("select vnam from t_fms_person where pnr = '9000002'"))
            Assert.Equal("9000002;1077;|1077;9000002", Value("select verantwortung || '|' || bearbeiter from t_umw_items where catalogid = 1593"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LorvemexImportKeepsTheSitesOfAnObligationOnceAndKeepsThemForAnUnknownSite()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' Groups of catalogue 265 for obligation 1 (SKA Weyer, 001561); obligation 2 names a site that is
            ' not mapped, and its item already holds a site.
            Query("insert into t_umw_gruppen (autoid, berid, catalogid, ogrpid, name) values (2650, 110, 265, null, 'Abfallrecht allgemein'), (2651, 120, 265, 2650, 'AWG 2002')")
            Query("update t_pvadw_reg_pflichten set liegname = 'Unbekannt' where alt_id = 2")
            Query("insert into t_umw_items (berid, catalogid, catalogidref, nr, ext_id, liegid) values (130, 265, 265, '1', 2, '001431')")
            uwm.LORVEMEXImportRechtsregisterToolStripMenuItem.Visible = True
            uwm.LORVEMEXImportRechtsregisterToolStripMenuItem.Enabled = True
            For i = 1 To 2
                Assert.Equal("Durch", Answering(Sub() uwm.LORVEMEXImportRechtsregisterToolStripMenuItem.PerformClick(), DialogResult.Yes, DialogResult.OK).Last())
            Next
            Assert.Equal("1|001561;2|001431", Value("select string_agg(ext_id || '|' || liegid, ';' order by ext_id) from t_umw_items where catalogidref = 265"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PersonenzuweisungenListsLeftPersonsAndReplacesOne()
        Dim form = StartHost()
        Try
            Dim fa = OpenAktivePersonen(Plugin(form))
            fa.cmdAuswertung.PerformClick()
            ' Without "active and inactive" only persons who left are listed: Leitner Eva, editor of item 201.
            Assert.Equal({"201|1000004"}, fa.dgStammdaten.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("colAutoID").Value & "|" & r.Cells("colPNR").Value).ToArray())
            PickingPerson("1000003", Sub() fa.cmdObjManInt.PerformClick())
            fa.cmbPerstyp.SelectedItem = "Bearbeiter"
            Dim msgs = Answering(Sub() fa.cmdZuweisungDurchfuehren.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal("Personen erfolgreich angepasst", msgs.Last())
            Assert.Equal("1000002;1000003;", Value("select bearbeiter from t_umw_items where autoid = 201"))
            fa.Close()
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PersonenzuweisungenRemovesThePersonFromBothLists()
        Dim form = StartHost()
        Try
            Query("update t_umw_items set verantwortung = '1000004;1000001;' where autoid = 200")
            Dim fa = OpenAktivePersonen(Plugin(form))
            fa.cmdAuswertung.PerformClick()
            Answering(Sub() fa.cmdZuweisungDurchfuehren.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal("1000001;|1000001;1000002;", Value("select verantwortung || '|' || bearbeiter from t_umw_items where autoid = 200"))
            Assert.Equal("1000001;|1000002;", Value("select verantwortung || '|' || bearbeiter from t_umw_items where autoid = 201"))
            fa.Close()
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PersonenzuweisungenFillsItemsWithoutPersonsOfTheChosenSite()
        Dim form = StartHost()
        Try
            Dim fa = OpenAktivePersonen(Plugin(form))
            fa.chkEintraegeOhnePers.Checked = True
            fa.cmdAuswertung.PerformClick()
            Assert.Equal("100001", CStr(fa.cmbLiegenschaften.SelectedValue))
            Assert.Equal(2, fa.dgStammdaten.Rows.Count)
            PickingPerson("1000003", Sub() fa.cmdObjManInt.PerformClick())
            Answering(Sub() fa.cmdZuweisungDurchfuehren.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal("1000003;|1000003;", Value("select verantwortung || '|' || bearbeiter from t_umw_items where autoid = 202"))
            fa.Close()
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub UeberpruefungListsTheItemsTheSecondDefinitionHasAndTheFirstLacks()
        Dim form = StartHost()
        Try
            ' A copy of item 100 (same item identity) in definition 11 is no change.
            Query("insert into t_umw_items (berid, catalogid, catalogidref, catalogoid, cataloguid, itemdefid, nr, paragraph) values (130, 11, 11, 12, 22, 100, '3', '§ 15 AWG 2002')")
            Plugin(form).cmnuUeberprufefung.PerformClick()
            Pump()
            Dim fu = Application.OpenForms.OfType(Of GarlaRen.FUeberpruefung)().Single()
            fu.cmbRegVon.SelectedIndex = fu.cmbRegVon.FindStringExact("Rechtsregister Abfall")
            fu.cmbRegNach.SelectedIndex = fu.cmbRegNach.FindStringExact("Rechtsregister Wasser")
            fu.cmdStart.PerformClick()
            Assert.Equal({"103|Wasserrecht|WRG 1959", "104|Wasserrecht|WRG 1959"},
                         fu.dgDaten.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("colAutoID").Value & "|" & r.Cells("colOgrpName").Value & "|" & r.Cells("colUgrpName").Value).OrderBy(Function(s) s).ToArray())
            fu.Close()
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MistakesGiveTheirMessageAndChangeNothing()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            Dim before = Snapshot()
            ' No marked row.
            Assert.Equal("Keine Liegenschaft ausgewählt", Answering(Sub() uwm.cmsKorrQuittierung.PerformClick(), DialogResult.Yes, DialogResult.OK).Last())
            Assert.Equal("Umweltdaten synchronisiert (Anlagenmanagement)", Answering(Sub() uwm.cmnuAnlagenSynch.PerformClick(), DialogResult.Yes, DialogResult.OK).Last())
            ' No catalog chosen.
            Mark(uwm, "100001")
            uwm.cmbKataloge.SelectedIndex = -1
            Assert.Equal("Das Update der Personen war erfolgreich", Answering(Sub() uwm.DatenAktualisierenToolStripMenuItem.PerformClick(), DialogResult.Yes, DialogResult.OK).Last())
            ' Questions answered with No, and the captions dialog cancelled.
            For Each item In {uwm.cmsKorrQuittierung, uwm.cmnuQuittiertBereinigen, uwm.cmnBearbeiterBereinigen, uwm.DRARALIOBereinigungBearbeiterToolStripMenuItem,
                              uwm.DatenAktualisierenToolStripMenuItem, uwm.cmnuAnlagenSynch}
                Assert.Single(Answering(Sub() item.PerformClick(), DialogResult.No))
            Next
            Driving(Of GarlaRen.FBeschreibungen)(Sub() uwm.cmsBezeichnungAnpassen.PerformClick(),
                                                 Sub(fb)
                                                     fb.tbRechtsregister.Text = "Rechtskataster"
                                                     fb.cmdClose.PerformClick()
                                                 End Sub)
            Dim fa = OpenAktivePersonen(uwm)
            fa.cmdAuswertung.PerformClick()
            Assert.Single(Answering(Sub() fa.cmdZuweisungDurchfuehren.PerformClick(), DialogResult.No))
            fa.Close()
            Assert.Equal(before, Snapshot())
        Finally
            form.Close()
        End Try
    End Sub
End Class
