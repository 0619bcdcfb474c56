''' <summary>The administration menu (Verwaltung) of UwmMain, clicked as the host loads the plug-in.</summary>
<Collection("UI")>
Public Class AdminMenuTests
    ''' <summary>Ticks a row of the site list in its check column, as a user clicks it.</summary>
    Private Shared Sub Mark(ByVal uwm As GarlaRen.UwmMain, ByVal rkvId As String)
        ' Mark finds the row by the site number in the inventory-number column and clicks its
        ' selection cell, so a test names a site instead of a row position. The site must already
        ' be listed in dgInv when a test marks it.
        ClickCell(uwm.dgInv, RowIndex(uwm.dgInv, uwm.colInventarnr.Name, rkvId), uwm.colSelected.Name)
    End Sub

    Private Shared Function Value(ByVal sql As String) As String
        ' Only the first column of the first row is read. A query without rows fails on Rows(0),
        ' so each checked query must return a row, and a NULL comes back as an empty string
        ' because Convert.ToString turns DBNull into one. Most assertions therefore join several
        ' columns into one text with || and compare that text whole.
        Return Convert.ToString(Query(sql).Rows(0)(0))
    End Function

    ''' <summary>The rows the jobs write, as text, to see that nothing changed.</summary>
    Private Shared Function Snapshot() As String
        Dim text As New Text.StringBuilder()
        ' Each table is read in a fixed order (autoid, or schluessel for the module texts), so two
        ' snapshots of unchanged data give the same text and Assert.Equal can compare them. Only
        ' these three tables are covered, so a test built on Snapshot sees no change in any other
        ' table, such as t_log_sql or t_pm_evroot.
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
                             ' OfType looks only at the form's direct controls, and Single fails
                             ' unless exactly one CheckedListBox is among them.
                             Dim list = f.Controls.OfType(Of CheckedListBox)().Single()
                             ' The tick goes to the entry whose text contains the number in
                             ' parentheses, so 1000003 does not pick an entry for 11000003. A
                             ' number with no entry gives FindIndex -1, which SetItemChecked
                             ' rejects with an exception.
                             list.SetItemChecked(list.Items.Cast(Of Object)().ToList().FindIndex(Function(i) CStr(i).Contains("(" & pnr & ")")), True)
                             ' Setting DialogResult to OK ends a modally shown form with OK, as if
                             ' the user had confirmed it.
                             f.DialogResult = DialogResult.OK
                         End Sub)
    End Sub

    Private Shared Function OpenAktivePersonen(ByVal uwm As GarlaRen.UwmMain) As GarlaRen.FAktivePersonen
        uwm.cmnuAktivePers.PerformClick()
        Pump()
        ' The form is found by its type among the open forms. Single fails when none is open or
        ' when two are, which is why each test closes its FAktivePersonen (fa.Close) before it
        ' ends.
        Return Application.OpenForms.OfType(Of GarlaRen.FAktivePersonen)().Single()
    End Function

    <Fact>
    Public Sub BezeichnungenAnpassenSavesTheCaptionsAndThePluginShowsThem()
        Dim form = StartHost()
        ' Each test closes the host form in Finally, so the form is closed even when an assertion
        ' throws.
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
            ' KatalogUeberschrift was not edited in the dialog, and its row still holds Kataloge,
            ' so saving writes the edited captions without losing the others.
            Assert.Equal("Kataloge", Value("select text from t_modul_texte where schluessel = 'KatalogUeberschrift'"))
            Assert.Equal("Rechtskataster", GarlaRen.UwmMain.p_Rechtsregister)
            ' The tab page text comes from entry.TabName when the plug-in is added, and later from
            ' the TabNameChanged handler that HostForm.AddPlugIn hooks. The new caption here
            ' therefore means the entry's name changed on saving.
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
            ' Items 201 and 204 get identical closed values. Their different results below then
            ' come only from the acknowledgements each has and from the site each belongs to.
            Query("update t_umw_items set quittiert = 1, durchgefuehrt = '20240101', ueberpruefungabgeschlossen = 'Ja' where autoid in (201, 204)")
            Mark(uwm, "100001")
            Dim msgs = Answering(Sub() uwm.cmsKorrQuittierung.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal("Abgleich durchgeführt", msgs.Last())
            ' Item 200's done date is the day of the acknowledgement inserted above, in yyyymmdd
            ' form. That is the later of its two acknowledgements; the other, by 1000002, is the
            ' earlier row that the next test keeps.
            Assert.Equal("20240402|Ja|1", Value("select durchgefuehrt || '|' || ueberpruefungabgeschlossen || '|' || quittiert from t_umw_items where autoid = 200"))
            ' Item 201 has no acknowledgement, so its done date and its 'Ja' are emptied and its
            ' flag goes back to 0, although it was marked closed in the same way as 204.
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
            ' This is a second acknowledgement of item 200 by 1000002, later than the one the data
            ' already holds for that pair.
            Query("insert into t_umw_items_quittiert (itemautoid, pnr, cruid, crdat) values (200, '1000002', 1, '2024-05-01 08:00')")
            Dim msgs = Answering(Sub() uwm.cmnuQuittiertBereinigen.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal("durch", msgs.Last())
            ' Item 200 keeps only the earlier row of the pair, and item 203 keeps its single row.
            ' The result is one row per item and person, with the later duplicate deleted.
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
            Query("insert into t_umw_items_quittiert (itemautoid, pnr, cruid, crdat) values (201, '1000003', 1, '2024-05-01 08:00'), (201, '1000004', 1, '2024-05-01 08:00'), (201, '100000', 1, '2024-05-01 08:00')")
            Answering(Sub() uwm.cmnBearbeiterBereinigen.PerformClick(), DialogResult.Yes)
            ' 100000 is only a part of the editor 1000004, not an editor itself.
            Assert.Equal("200|1000002;201|1000004;203|1000003", Value("select string_agg(itemautoid || '|' || pnr, ';' order by itemautoid) from t_umw_items_quittiert"))
            ' The log holds two rows with this description, as many as the acknowledgements this
            ' test expects to be removed (1000003 and 100000 on item 201).
            Assert.Equal("2", Value("select count(*) from t_log_sql where beschreibung = 'quittierung wird korrigiert'"))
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
            ' '1000002;1000004;1000002;' keeps each number once, in first-seen order, giving
            ' '1000002;1000004;'. '1000001;;1000001' loses both the empty entry and the repeat,
            ' even though the repeat is last and has no semicolon, giving '1000001;'. Each result
            ' ends with a semicolon.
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
            ' The catalog is chosen by its exact text. FindStringExact gives -1 when no entry
            ' matches, and that index leaves nothing selected.
            uwm.cmbKataloge.SelectedIndex = uwm.cmbKataloge.FindStringExact("Rechtsregister Abfall")
            Mark(uwm, "100001")
            Dim msgs = Answering(Sub() uwm.DatenAktualisierenToolStripMenuItem.PerformClick(), DialogResult.Yes, DialogResult.OK)
            ' The two checks that follow read item 202 at the marked site 100001 and item 203 at
            ' the unmarked 100002. Item 202's responsible list comes back as 1000003 without a
            ' trailing semicolon, while its editor list has one.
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
            ' Definition item 100 is given 1000002 as its responsible person before the run.
            Query("update t_umw_items set verantwortung = '1000002;' where autoid = 100")
            uwm.cmbKataloge.SelectedIndex = uwm.cmbKataloge.FindStringExact("Rechtsregister Abfall")
            Mark(uwm, "100002")
            Answering(Sub() uwm.DatenAktualisierenToolStripMenuItem.PerformClick(), DialogResult.Yes, DialogResult.OK)
            ' The expected value is exactly '1000002;', one number with its semicolon. Any number
            ' added from the assignment at 100001-001 would lengthen it.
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
            ' Item 203 starts with 1000003 as its only editor, as the unchanged 203 in the earlier
            ' test shows. Afterwards the expected editors are 1000002 and then 1000003, each once,
            ' even though 1000003 arrives both from the category and from its acknowledgement of
            ' 203.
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
            ' The job runs twice on the same marked site, each time answered Yes and then OK, and
            ' both runs must report the synchronisation.
            For i = 1 To 2
                Dim msgs = Answering(Sub() uwm.cmnuAnlagenSynch.PerformClick(), DialogResult.Yes, DialogResult.OK)
                Assert.Equal("Umweltdaten synchronisiert (Anlagenmanagement)", msgs.Last())
            Next
            ' Definition item 102 comes from the plant management and names no site; the second run adds nothing.
            Assert.Equal("100,102", Value("select string_agg(itemidref::text, ',' order by itemidref) from t_umw_items where berid = 230 and catalogid = 21"))
            ' The item added for 102 carries site 100002, the paragraph '§ 4 AVV' and fromanlagen
            ' 1. Value reads only the first row, so a second copy is caught by the itemidref list
            ' checked just before this line, not here.
            Assert.Equal("100002|§ 4 AVV|1", Value("select liegid || '|' || paragraph || '|' || fromanlagen from t_umw_items where catalogid = 21 and itemidref = 102"))
            ' A site whose number is shorter than six characters keeps its whole number.
            Query("insert into t_liegenschaft (liegid, wirtschaftskoerper) values ('10005', 'Depot Ried'); " &
                  "insert into t_umw_definitionen (autoid, berid, name, catalogidref, liegid) values (23, 200, 'Rechtsregister Abfall - 2024', 10, '10005')")
            ' Flipping the check box works from either start state. Mark looks the site up in
            ' dgInv, so 10005 must be listed there first.
            uwm.chkAnzeige.Checked = Not uwm.chkAnzeige.Checked
            Mark(uwm, "10005")
            Assert.Equal("Umweltdaten synchronisiert (Anlagenmanagement)", Answering(Sub() uwm.cmnuAnlagenSynch.PerformClick(), DialogResult.Yes, DialogResult.OK).Last())
            ' Site 10005, five characters long, comes back whole in the new item of definition 23.
            Assert.Equal("10005", Value("select liegid from t_umw_items where catalogid = 23 and itemidref = 102"))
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
            ' PerformClick on a ToolStripItem raises Click only when the item is enabled and
            ' available, so the hidden import is made visible and enabled first.
            uwm.ImportToolStripMenuItem.Visible = True
            uwm.ImportToolStripMenuItem.Enabled = True
            ' Assert.Equal on an array requires exactly this one message. No dialog results are
            ' passed, and no question comes before it.
            Assert.Equal({"Objektverantwortliche wurde erfolgreich angelegt"}, Answering(Sub() uwm.ImportToolStripMenuItem.PerformClick()).ToArray())
            ' Two category rows are written for site 100002, compared here in sorted order.
            Assert.Equal("Anna,Karl", Value("select string_agg(kategorie, ',' order by kategorie) from t_objekt_verantwortliche where rkvid = '100002'"))
        Finally
            form.Close()
        End Try
    End Sub

    ''' <summary>Turns on a hidden menu item and clicks it.</summary>
    Private Shared Function Run(ByVal item As ToolStripMenuItem, ParamArray answers As DialogResult()) As List(Of String)
        ' Run turns on a hidden item, as some tests do by hand, passes the answers on to Answering
        ' and returns the messages for the assertions.
        item.Visible = True
        item.Enabled = True
        Return Answering(Sub() item.PerformClick(), answers)
    End Function

    <Fact>
    Public Sub Import2012CopiesATemplateItemThePreviousRegisterLacks()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' Register 30 (catalog 262) has no item with the template item's sortierung.
            Query("insert into t_umw_gruppen (autoid, berid, catalogid, ogrpid, name) values (1097, 110, 413, null, 'Abfall'), (1098, 120, 413, 1097, 'AWG')")
            ' The template item belongs to catalog 413, in the group and sub group inserted just
            ' before, and has sortierung '1'.
            Query("insert into t_umw_items (berid, catalogid, catalogidref, catalogoid, cataloguid, nr, sortierung, freigegeben) values (130, 413, 413, 1097, 1098, '1', '1', 1)")
            Query("insert into t_umw_definitionen (autoid, berid, name, catalogidref, liegid) values (30, 200, 'Abfall 2011', 262, '100001')")
            ' Exactly one message, durch, is expected. No dialog results are passed, so the import
            ' must ask nothing.
            Assert.Equal({"durch"}, Run(uwm.cmsImportRechtsreg2012).ToArray())
            ' The new item sits in a definition of catalog 413 for register 30's site 100001, with
            ' the template's sortierung 1 and the deadline 20121231. Value reads only the first
            ' row, so this check alone would not show a second written item.
            Assert.Equal("100001|1|20121231", Value("select d.liegid || '|' || i.sortierung || '|' || i.termin from t_umw_items i join t_umw_definitionen d on d.autoid = i.catalogid where i.berid = 230 and d.catalogidref = 413"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Imports2014And2015CarryThePersonsOverForASortierungWithASpace()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' Register 30 (catalog 808) has item "1 a" with its persons; the templates of 966 and 1124 take the site's persons.
            Query("insert into t_umw_gruppen (autoid, berid, catalogid, ogrpid, name) values (1169, 110, 966, null, 'Abfall'), (1170, 120, 966, 1169, 'AWG'), (1205, 110, 1124, null, 'Abfall'), (1206, 120, 1124, 1205, 'AWG')")
            Query("insert into t_umw_items (berid, catalogid, catalogidref, catalogoid, cataloguid, nr, sortierung, verantwortungsbemerkung, freigegeben) values " &
                  "(130, 966, 966, 1169, 1170, '1', '1 a', 'Dienststelle', 1), (130, 1124, 1124, 1205, 1206, '1', '1 a', 'Dienststelle', 1)")
            Query("insert into t_umw_definitionen (autoid, berid, name, catalogidref, liegid) values (30, 200, 'Abfall 2013', 808, '100001')")
            ' Register 30's own item, also with sortierung '1 a', holds the persons that both new
            ' items are expected to carry.
            Query("insert into t_umw_items (berid, catalogid, catalogidref, nr, sortierung, verantwortung, bearbeiter) values (230, 30, 808, '1', '1 a', '1000003;', '1000002;')")
            ' The 2014 and 2015 imports each get one Yes and must end with durch. The 2014 import
            ' runs first.
            Assert.Equal("durch", Run(uwm.cmnuImportRechtsregister2014, DialogResult.Yes).Last())
            Assert.Equal("durch", Run(uwm.cmnuImportRechtsregister2015, DialogResult.Yes).Last())
            ' The 2014 item (catalog 966) and the 2015 item (catalog 1124) both end with
            ' responsible 1000003; and editor 1000002;, the values of register 30's '1 a' item.
            ' The space in '1 a' therefore did not stop the match.
            Assert.Equal("966|1000003;|1000002;,1124|1000003;|1000002;",
                         Value("select string_agg(i.catalogidref || '|' || i.verantwortung || '|' || i.bearbeiter, ',' order by i.catalogidref) from t_umw_items i where i.berid = 230 and i.catalogidref in (966, 1124)"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ProzesseNeuStopsOnlyTheProcessesOfItsOwnRegisters()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' Register 5 of catalog 413 and a running process of it; "-C5" also begins "-C50", a process of an unrelated register.
            Query("insert into t_umw_definitionen (autoid, berid, name, catalogidref, liegid) values (5, 200, 'Abfall 2012', 413, '100002')")
            ' Both processes are running (status 10), and their ZUID texts differ only in C5
            ' against C50.
            Query("insert into t_pm_evroot (bereich, subbereich, zuid, zuidtext, statusnum, params) values " &
                  "('UmweltmanagementRechtsregister', 'UwmErinnerung', 300, '100002-C5-COG10-CUG20-ID100', 10, '<Termin><ZUIDText>100002-C5-COG10-CUG20-ID100</ZUIDText></Termin>'), " &
                  "('UmweltmanagementRechtsregister', 'UwmErinnerung', 301, '100002-C50-COG10-CUG20-ID100', 10, '<Termin><ZUIDText>100002-C50-COG10-CUG20-ID100</ZUIDText></Termin>')")
            ' The job is answered Yes once and must end with durch.
            Assert.Equal("durch", Run(uwm.cmnProzesseNeu, DialogResult.Yes).Last())
            ' In '300|200,301|10', process 300 of register 5 moves from status 10 to 200, while
            ' 301 stays at 10 although its text also starts with '100002-C5'. Only the exact
            ' register number matches.
            Assert.Equal("300|200,301|10", Value("select string_agg(zuid || '|' || statusnum, ',' order by zuid) from t_pm_evroot where zuid >= 300"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Import2011TakesSourceRegistersWithoutOrWithEmptyPreviousItems()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' The hidden import reads group 1056 with its sub group and the template items of catalog 262.
            Query("insert into t_umw_gruppen (autoid, berid, catalogid, ogrpid, name, sortierung) values (1056, 110, 262, NULL, 'Abfall', '1'), (1057, 120, 262, 1056, 'AWG', '1')")
            Query("insert into t_umw_items (autoid, berid, catalogid, catalogidref, catalogoid, cataloguid, nr, sortierung, verantwortung, bearbeiter, freigegeben) values (301, 130, 262, 262, 1056, 1057, '1', '1', '1000001;', '1000002;', 1)")
            ' Register 30 has no items yet; register 31 has one without deadline and reminder.
            Query("insert into t_umw_definitionen (autoid, berid, name, catalogidref, sortierung, liegid) values (30, 200, 'Abfall 2010', 71, '1', '100001'), (31, 200, 'Abfall 2010', 71, '1', '100002')")
            ' Item 302 of register 31 has neither deadline nor reminder. The expected result
            ' treats register 31 like register 30, which has no item at all.
            Query("insert into t_umw_items (autoid, berid, catalogid, catalogidref, itemidref, nr, sortierung, verantwortung, bearbeiter, termin, erinnerung) values (302, 230, 31, 71, 1, '1', '1', '1000002;', '1000003;', NULL, NULL)")
            uwm.cmsImportRechtsreg2011.Visible = True
            uwm.cmsImportRechtsreg2011.Enabled = True
            ' This run gets no dialog results and must give durch as its only message.
            Assert.Equal({"durch"}, Answering(Sub() uwm.cmsImportRechtsreg2011.PerformClick()).ToArray())
            ' The result has one row per site, and both rows point at template item 301 with
            ' deadline 20111231. Neither the empty register 30 nor register 31, with its item
            ' lacking dates, was skipped.
            Assert.Equal("100001|301|20111231;100002|301|20111231",
                         Value("select string_agg(d.liegid || '|' || i.itemidref || '|' || i.termin, ';' order by d.liegid) from t_umw_definitionen d join t_umw_items i on i.catalogid = d.autoid and i.berid = 230 where d.catalogidref = 262"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub KopierenMusterwerkRemapsEachItemOnceWhenAnAutoidIsAnotherSortierung()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' The hidden conversion: register 21 was number 1 and register 20 number 21, so item 300 of
            ' number 1 belongs to 21 and item 203 of number 21 to 20. No definition items to relink.
            Query("delete from t_umw_items where berid = 130")
            ' Definition 20 gets the number 21 while register 21 has number 1. The value 21 is
            ' then both a register's autoid and another register's number.
            Query("update t_umw_definitionen set sortierung = '21' where autoid = 20")
            Query("insert into t_umw_items (autoid, berid, catalogid, catalogidref, itemidref, nr, sortierung) values (300, 230, 1, 10, 100, '1', '1')")
            ' Button.PerformClick only clicks a button that can be selected, which needs it
            ' visible.
            uwm.cmdCopyJahr.Visible = True
            Assert.Equal({"durch"}, Answering(Sub() uwm.cmdCopyJahr.PerformClick()).ToArray())
            ' Items 200 and 203 of number 21 move to 20, and item 300 of number 1 moves to 21. A
            ' second remapping pass would carry 300 on from 21 to 20, so '300|21' shows each item
            ' was moved once.
            Assert.Equal("200|20;203|20;300|21", Value("select string_agg(autoid || '|' || catalogid, ';' order by autoid) from t_umw_items where autoid in (200, 203, 300)"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub KopierenMusterwerkChangesNothingWhenAGroupIsMissing()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' Items 103 and 104 name sub group 22 by its number 5 and are converted first; item 102's
            ' sub group number 21 has no group.
            Query("update t_umw_gruppen set sortierung = '5' where autoid = 22")
            ' Items 103 and 104 now name sub group number 5, which group 22 has after the update
            ' above.
            Query("update t_umw_items set cataloguid = 5 where autoid in (103, 104)")
            uwm.cmdCopyJahr.Visible = True
            ' The snapshot is taken after the setup, so only changes made by the job itself count.
            Dim before = Snapshot()
            ' Exactly one message is expected, starting with Fehler.
            Assert.StartsWith("Fehler", Answering(Sub() uwm.cmdCopyJahr.PerformClick()).Single())
            ' Items 103 and 104 are converted before 102 fails, so an equal snapshot shows their
            ' conversion did not remain either.
            Assert.Equal(before, Snapshot())
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ObjektverantwortlicheImportRunTwiceWritesEachOfficerOnce()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' This is the same kind of item as in the single-run import test, here for the sub
            ' site 100001-001, which is also the site marked.
            Query("insert into t_umw_items (berid, catalogid, catalogidref, nr, verantwortung, bearbeiter, freigegeben, fromanlagen, liegid) values (130, 1593, 1593, '1', '1000002;', '1000003;', 1, 0, '100001-001')")
            Mark(uwm, "100001-001")
            uwm.ImportToolStripMenuItem.Visible = True
            uwm.ImportToolStripMenuItem.Enabled = True
            ' Two runs, each expected to give only the success message.
            For i = 1 To 2
                Assert.Equal({"Objektverantwortliche wurde erfolgreich angelegt"}, Answering(Sub() uwm.ImportToolStripMenuItem.PerformClick()).ToArray())
            Next
            ' Each rkvid and category appears once after two runs, so the second run added no
            ' duplicate. The filter on the two categories leaves the table's other rows out of the
            ' comparison.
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
            ' 77 stands first, with a semicolon, in one list and last, without one, in the other.
            ' 1077 ends in the digits 77.
            Query("insert into t_umw_items (berid, catalogid, catalogidref, nr, verantwortung, bearbeiter) values (230, 1593, 1593, '1', '77;1077;', '1077;77')")
            uwm.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.Visible = True
            uwm.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.Enabled = True
            ' The expected message is capital Durch. Assert.Equal compares case-sensitively, so it
            ' differs from the lower-case durch of other jobs.
            Assert.Equal({"Durch"}, Answering(Sub() uwm.UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.PerformClick()).ToArray())
            ' The new category person 9000002 carries Abfall, taken from function person 77, in
            ' its vnam.
            Assert.Equal("Kategorie(Abfall)", Value("select vnam from t_fms_person where pnr = '9000002'"))
            ' '77;1077;' becomes '9000002;1077;' and '1077;77' becomes '1077;9000002'. The number
            ' is replaced in both positions, 1077 is left alone, and no semicolon is added at the
            ' end.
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
            ' Obligation 2's item already holds site 001431 and ext_id 2, the number that alt_id 2
            ' has in the obligations table.
            Query("insert into t_umw_items (berid, catalogid, catalogidref, nr, ext_id, liegid) values (130, 265, 265, '1', 2, '001431')")
            uwm.LORVEMEXImportRechtsregisterToolStripMenuItem.Visible = True
            uwm.LORVEMEXImportRechtsregisterToolStripMenuItem.Enabled = True
            ' Two runs, each answered Yes and then OK. The second run checks that repeating the
            ' import neither adds rows nor changes sites.
            For i = 1 To 2
                Assert.Equal("Durch", Answering(Sub() uwm.LORVEMEXImportRechtsregisterToolStripMenuItem.PerformClick(), DialogResult.Yes, DialogResult.OK).Last())
            Next
            ' There is one row per obligation. A second row for ext_id 1 would appear twice in the
            ' string. Obligation 2 keeps 001431 because its site name, Unbekannt, is not mapped.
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
            ' The person picked in the selector, 1000003, becomes the replacement for the listed
            ' person.
            PickingPerson("1000003", Sub() fa.cmdObjManInt.PerformClick())
            ' Type Bearbeiter is chosen before the run, and the check below reads item 201's
            ' editor list.
            fa.cmbPerstyp.SelectedItem = "Bearbeiter"
            Dim msgs = Answering(Sub() fa.cmdZuweisungDurchfuehren.PerformClick(), DialogResult.Yes, DialogResult.OK)
            Assert.Equal("Personen erfolgreich angepasst", msgs.Last())
            ' 1000004 is replaced in place by 1000003, behind 1000002, and each number keeps its
            ' semicolon.
            Assert.Equal("1000002;1000003;", Value("select bearbeiter from t_umw_items where autoid = 201"))
            ' The form is closed so that the next OpenAktivePersonen finds a single open form.
            fa.Close()
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PersonenzuweisungenRemovesThePersonFromBothLists()
        Dim form = StartHost()
        Try
            ' Item 200 gets 1000004 first in its responsible list, ahead of 1000001.
            Query("update t_umw_items set verantwortung = '1000004;1000001;' where autoid = 200")
            ' Only the whole number goes: not the tail of a longer one, and also when it is last without ';'.
            Query("update t_umw_items set verantwortung = '21000004;', bearbeiter = '1000001;1000004' where autoid = 202")
            Dim fa = OpenAktivePersonen(Plugin(form))
            fa.cmdAuswertung.PerformClick()
            ' Nothing is picked before the run, so the person is taken out of the lists instead of
            ' being swapped.
            Answering(Sub() fa.cmdZuweisungDurchfuehren.PerformClick(), DialogResult.Yes, DialogResult.OK)
            ' '1000004;1000001;' becomes '1000001;', with the leading entry going together with
            ' its semicolon. Item 200's editors keep their order.
            Assert.Equal("1000001;|1000001;1000002;", Value("select verantwortung || '|' || bearbeiter from t_umw_items where autoid = 200"))
            Assert.Equal("1000001;|1000002;", Value("select verantwortung || '|' || bearbeiter from t_umw_items where autoid = 201"))
            ' '21000004;' stays whole, and '1000001;1000004' loses its last entry, ending as
            ' '1000001;'.
            Assert.Equal("21000004;|1000001;", Value("select verantwortung || '|' || bearbeiter from t_umw_items where autoid = 202"))
            fa.Close()
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PersonenzuweisungenReplacesOnlyTheWholeNumber()
        Dim form = StartHost()
        Try
            Query("update t_umw_items set verantwortung = '11000004;' where autoid = 200")
            Dim fa = OpenAktivePersonen(Plugin(form))
            fa.cmdAuswertung.PerformClick()
            PickingPerson("1000003", Sub() fa.cmdObjManInt.PerformClick())
            Answering(Sub() fa.cmdZuweisungDurchfuehren.PerformClick(), DialogResult.Yes, DialogResult.OK)
            ' '11000004;' is untouched because 1000004 is only its tail.
            Assert.Equal("11000004;", Value("select verantwortung from t_umw_items where autoid = 200"))
            ' In the same run, item 201's whole 1000004 is still replaced by 1000003.
            Assert.Equal("1000002;1000003;", Value("select bearbeiter from t_umw_items where autoid = 201"))
            fa.Close()
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PersonenzuweisungenWithoutAPersonToReplaceChangesNothing()
        Dim form = StartHost()
        Try
            ' No evaluation yet, so no person is chosen in "vorh. Personen".
            Dim fa = OpenAktivePersonen(Plugin(form))
            Dim before = Snapshot()
            Answering(Sub() fa.cmdZuweisungDurchfuehren.PerformClick(), DialogResult.Yes, DialogResult.OK)
            ' The equal snapshot shows the run wrote nothing: neither a removal nor a replacement.
            Assert.Equal(before, Snapshot())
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
            ' After the evaluation the chosen site is 100001, and the items filled below belong to
            ' it.
            Assert.Equal("100001", CStr(fa.cmbLiegenschaften.SelectedValue))
            Assert.Equal(2, fa.dgStammdaten.Rows.Count)
            PickingPerson("1000003", Sub() fa.cmdObjManInt.PerformClick())
            Answering(Sub() fa.cmdZuweisungDurchfuehren.PerformClick(), DialogResult.Yes, DialogResult.OK)
            ' Item 202 gets the picked 1000003 as both responsible person and editor, each with a
            ' trailing semicolon.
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
            Plugin(form).cmnuUeberpruefung.PerformClick()
            Pump()
            ' Single needs exactly one FUeberpruefung open, and the form is closed again before
            ' the host form.
            Dim fu = Application.OpenForms.OfType(Of GarlaRen.FUeberpruefung)().Single()
            fu.cmbRegVon.SelectedIndex = fu.cmbRegVon.FindStringExact("Rechtsregister Abfall")
            fu.cmbRegNach.SelectedIndex = fu.cmbRegNach.FindStringExact("Rechtsregister Wasser")
            fu.cmdStart.PerformClick()
            ' OrderBy sorts the rows as text, so the grid's own row order does not matter. The
            ' copy of item 100 shares itemdefid 100 and is not listed; items 103 and 104 are.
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
            ' One snapshot is taken before all the mistakes, and each step below must leave these
            ' three tables unchanged.
            Dim before = Snapshot()
            ' No marked row.
            Assert.Equal("Keine Liegenschaft ausgewählt", Answering(Sub() uwm.cmsKorrQuittierung.PerformClick(), DialogResult.Yes, DialogResult.OK).Last())
            ' With nothing marked, the synchronisation still reports success. Only the closing
            ' snapshot comparison shows that it wrote no item.
            Assert.Equal("Umweltdaten synchronisiert (Anlagenmanagement)", Answering(Sub() uwm.cmnuAnlagenSynch.PerformClick(), DialogResult.Yes, DialogResult.OK).Last())
            ' No catalog chosen.
            Mark(uwm, "100001")
            ' SelectedIndex -1 clears the catalog choice after marking, so the update runs with a
            ' marked site but no catalog and still reports success.
            uwm.cmbKataloge.SelectedIndex = -1
            Assert.Equal("Das Update der Personen war erfolgreich", Answering(Sub() uwm.DatenAktualisierenToolStripMenuItem.PerformClick(), DialogResult.Yes, DialogResult.OK).Last())
            ' Questions answered with No, and the captions dialog cancelled.
            For Each item In {uwm.cmsKorrQuittierung, uwm.cmnuQuittiertBereinigen, uwm.cmnBearbeiterBereinigen, uwm.DRARALIOBereinigungBearbeiterToolStripMenuItem,
                              uwm.DatenAktualisierenToolStripMenuItem, uwm.cmnuAnlagenSynch}
                ' A single message per job means each one stopped at its question once it was
                ' answered No.
                Assert.Single(Answering(Sub() item.PerformClick(), DialogResult.No))
            Next
            Driving(Of GarlaRen.FBeschreibungen)(Sub() uwm.cmsBezeichnungAnpassen.PerformClick(),
                                                 Sub(fb)
                                                     fb.tbRechtsregister.Text = "Rechtskataster"
                                                     ' cmdClose leaves the dialog with the caption edited
                                                     ' but not saved.
                                                     fb.cmdClose.PerformClick()
                                                 End Sub)
            Dim fa = OpenAktivePersonen(uwm)
            fa.cmdAuswertung.PerformClick()
            ' Declining the assignment after an evaluation ends with the question alone.
            Assert.Single(Answering(Sub() fa.cmdZuweisungDurchfuehren.PerformClick(), DialogResult.No))
            fa.Close()
            ' One comparison at the end covers every step above. The messages alone could not show
            ' this, since two of them report success.
            Assert.Equal(before, Snapshot())
        Finally
            form.Close()
        End Try
    End Sub
End Class
