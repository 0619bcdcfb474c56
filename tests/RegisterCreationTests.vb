Imports System.Reflection

''' <summary>Creating, copying and preparing registers, through the dialogs that ucCatalogs opens.</summary>
<Collection("UI")>
Public Class RegisterCreationTests
    ''' <summary>
    ''' The name of definition 10. Registers made from it are named this plus " - " and the year,
    ''' which is how the queries below find them.
    ''' </summary>
    Private Const Def10 As String = "Rechtsregister Abfall"

    ''' <summary>The catalogs view of a site, opened by the site's register link in the main list.</summary>
    Private Shared Function SiteView(ByVal uwm As GarlaRen.UwmMain, ByVal rkvId As String) As GarlaRen.ucCatalogs
        ' Clicking the register link in the site's row of the main list puts a catalogs view in
        ' the main panel. Single throws unless exactly one such view is there.
        ClickCell(uwm.dgInv, RowIndex(uwm.dgInv, uwm.colInventarnr.Name, rkvId), uwm.colRefRegister.Name)
        Return uwm.panMain.Controls.OfType(Of GarlaRen.ucCatalogs)().Single()
    End Function

    ''' <summary>The register definitions view, opened by the "…definition verwalten" button.</summary>
    Private Shared Function DefinitionView(ByVal uwm As GarlaRen.UwmMain) As GarlaRen.ucCatalogs
        uwm.cmdRechtsregister.PerformClick()
        Pump()
        Return uwm.panMain.Controls.OfType(Of GarlaRen.ucCatalogs)().Single()
    End Function

    Private Shared Function Shown(ByVal view As GarlaRen.ucCatalogs) As List(Of String)
        ' Register names in grid order, used to check that a new or copied register is listed in
        ' the view.
        Return view.dgRegister.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(view.colName.Name).Value)).ToList()
    End Function

    Private Shared Function Count(ByVal sql As String) As Integer
        ' Counts the returned rows, so callers select 1 for each matching row instead of using
        ' count(*).
        Return Query(sql).Rows.Count
    End Function

    <Fact>
    Public Sub NewRegisterCreatesTheRegisterWithOneItemPerDefinitionItem()
        Dim form = StartHost()
        Try
            Dim view = SiteView(Plugin(form), "100002")
            ' The current year is used because the seed data already has a register for 2024, as
            ' the next test relies on.
            Dim jahr As Integer = Date.Now.Year
            Dim texts = Driving(Of GarlaRen.FNewRegisterInstance)(
                Sub() view.cmdNewRegister.PerformClick(),
                Sub(f)
                    ' A definition and a year are all that is set. A successful save shows no
                    ' message, which is why the texts are expected to be empty.
                    f.cbRechtsregisterdef.SelectedValue = 10
                    f.numJahr.Value = jahr
                    f.cmdSave.PerformClick()
                End Sub)
            Assert.Empty(texts)
            ' The register is found by site and by the composed name. Its catalogidref must point
            ' back to definition 10.
            Dim reg = Query("select autoid, catalogidref from t_umw_definitionen where berid = 200 and liegid = '100002' and name = '" & Def10 & " - " & jahr & "'")
            Assert.Equal(1, reg.Rows.Count)
            Assert.Equal(10, CInt(reg.Rows(0)("catalogidref")))
            Dim items = Query("select itemidref from t_umw_items where berid = 230 and catalogid = " & CInt(reg.Rows(0)("autoid")) & " order by itemidref")
            ' One register item for each item of definition 10, each with itemidref set to the
            ' source item's id: 100, 101 and 102.
            Assert.Equal({100, 101, 102}, items.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToArray())
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NewRegisterForAYearThatHasOneAsksAndNoCreatesNothing()
        Dim form = StartHost()
        Try
            Dim view = SiteView(Plugin(form), "100002")
            ' Both counts are taken before the attempt, so the No answer can be shown to leave
            ' both tables untouched.
            Dim before = Count("select 1 from t_umw_definitionen where berid = 200")
            Dim items = Count("select 1 from t_umw_items")
            Dim texts = Driving(Of GarlaRen.FNewRegisterInstance)(
                Sub() view.cmdNewRegister.PerformClick(),
                Sub(f)
                    f.cbRechtsregisterdef.SelectedValue = 10
                    ' 2024 already has a register of this definition at this site, which raises
                    ' the question that No declines.
                    f.numJahr.Value = 2024
                    f.cmdSave.PerformClick()
                End Sub, DialogResult.No)
            Assert.Single(texts)
            Assert.StartsWith("Eintrag für dieses Jahr bereits vorhanden", texts(0))
            Assert.Equal(before, Count("select 1 from t_umw_definitionen where berid = 200"))
            Assert.Equal(items, Count("select 1 from t_umw_items"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ExtendedNewRegisterForAYearThatHasOneAsksAndNoCreatesNothing()
        Dim form = StartHost()
        Try
            Dim view = SiteView(Plugin(form), "100002")
            Dim before = Count("select 1 from t_umw_definitionen where berid = 200")
            Dim items = Count("select 1 from t_umw_items")
            Dim texts = Driving(Of GarlaRen.FneueRechtsregisterZuweisung100)(
                Sub() view.cmdNewRegisterVergleich.PerformClick(),
                Sub(f)
                    f.cbRechtsregisterdef.SelectedValue = 10
                    f.numJahr.Value = 2024
                    ' The first save has plant items ticked and no comparison register (-1). The
                    ' second save uses comparison register 21. Both hit the existing year, and the
                    ' two No answers go to the two questions in order.
                    f.chkAnlagen.Checked = True
                    f.cmbVergleichsregister.SelectedValue = -1
                    f.cmdSave.PerformClick()
                    f.cmbVergleichsregister.SelectedValue = 21
                    f.cmdSave.PerformClick()
                    ' Exit ends the dialog after both saves were declined, and the dialog stays
                    ' open until then.
                    f.cmdExit.PerformClick()
                End Sub, DialogResult.No, DialogResult.No)
            Assert.Equal(2, texts.Count)
            Assert.All(texts, Sub(t) Assert.StartsWith("Eintrag für dieses Jahr bereits vorhanden", t))
            Assert.Equal(before, Count("select 1 from t_umw_definitionen where berid = 200"))
            Assert.Equal(items, Count("select 1 from t_umw_items"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NewRegisterDialogsReportAFailedLoad()
        Dim form = StartHost()
        Try
            Dim view = SiteView(Plugin(form), "100002")
            ' The register definitions cannot be read (a database error).
            Query("alter table t_umw_definitionen rename column beschreibung to beschreibung_alt")
            Dim texts = Driving(Of GarlaRen.FNewRegisterInstance)(Sub() view.cmdNewRegister.PerformClick(), Sub(f) f.Close())
            ' The second dialog's texts are appended, so both reports are checked together.
            texts.AddRange(Driving(Of GarlaRen.FneueRechtsregisterZuweisung100)(Sub() view.cmdNewRegisterVergleich.PerformClick(), Sub(f) f.Close()))
            Assert.Equal(2, texts.Count)
            Assert.All(texts, Sub(t) Assert.StartsWith("Fehler beim Laden.", t))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ExtendedNewRegisterReplacesPersonsByTheSitesAutomaticPersonsAndAddsNoPlantItemTwice()
        Dim form = StartHost()
        Try
            Dim view = SiteView(Plugin(form), "100001")
            Dim jahr As Integer = Date.Now.Year
            Dim texts = Driving(Of GarlaRen.FneueRechtsregisterZuweisung100)(
                Sub() view.cmdNewRegisterVergleich.PerformClick(),
                Sub(f)
                    f.cbRechtsregisterdef.SelectedValue = 10
                    ' -1 as the comparison register creates the register without one, which the
                    ' success text confirms.
                    f.cmbVergleichsregister.SelectedValue = -1
                    f.numJahr.Value = jahr
                    ' Plant items are ticked. The expected rows still list each definition item
                    ' exactly once.
                    f.chkAnlagen.Checked = True
                    f.cmdSave.PerformClick()
                    f.cmdExit.PerformClick()
                End Sub)
            Assert.Equal({"Erfolgreich angelegt(ohne Vergleichsregister)"}, texts.ToArray())
            ' Each row joins itemidref, verantwortung and bearbeiter with '|'. In the expected
            ' values 1000003 stands where the category's persons were, 1000001 stays, and 1000003
            ' is not repeated where it was already present.
            Dim items = Query("select i.itemidref, i.verantwortung, i.bearbeiter from t_umw_items i join t_umw_definitionen d on d.autoid = i.catalogid " &
                              "where i.berid = 230 and d.liegid = '100001' and d.name = '" & Def10 & " - " & jahr & "' order by i.itemidref")
            ' 1000002 and the virtual 9000001 are the category "Abfallbeauftragter", which the site gives to 1000003.
            Assert.Equal({"100|1000001;|1000003;", "101|1000001;|1000001;1000003;", "102|1000003;|1000003;"},
                         items.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ExtendedNewRegisterCopiesAComparisonItemWithEmptyFieldsAndPointsItsReminderAtIt()
        Dim form = StartHost()
        Try
            ' The comparison item and its definition item have a deadline, no reminder and no responsibility remark.
            Query("update t_umw_items set erinnerung = null where autoid in (103, 204)")
            Dim view = SiteView(Plugin(form), "100001-001")
            Dim jahr As Integer = Date.Now.Year
            Driving(Of GarlaRen.FneueRechtsregisterZuweisung100)(
                Sub() view.cmdNewRegisterVergleich.PerformClick(),
                Sub(f)
                    f.cbRechtsregisterdef.SelectedValue = 11
                    ' Comparison register 22 supplies the item, so its values are the ones copied
                    ' into the new register of definition 11.
                    f.cmbVergleichsregister.SelectedValue = 22
                    f.numJahr.Value = jahr
                    f.cbBemerkung.SelectedIndex = 1
                    f.cbTermin.SelectedIndex = 1
                    ' Index 1 is chosen in the remark, deadline and reminder boxes. The result
                    ' shows the deadline copied while the reminder and remark stay null.
                    f.cbErinnerung.SelectedIndex = 1
                    f.cmdSave.PerformClick()
                    f.cmdExit.PerformClick()
                End Sub)
            Dim items = Query("select i.autoid, i.itemidref, i.termin, coalesce(i.erinnerung, '-'), coalesce(i.verantwortungsbemerkung, '-') from t_umw_items i " &
                              "join t_umw_definitionen d on d.autoid = i.catalogid where i.berid = 230 and d.liegid = '100001-001' and d.name = 'Rechtsregister Wasser - " & jahr & "'")
            Assert.Equal(1, items.Rows.Count)
            ' The new item's autoid, used to find the reminder event that now points at it.
            Dim id As Integer = CInt(items.Rows(0)(0))
            ' The autoid is skipped: item 103, deadline 20251031, and '-' where coalesce replaced
            ' a null.
            Assert.Equal("103|20251031|-|-", String.Join("|", items.Rows(0).ItemArray.Skip(1)))
            ' The deadline's reminder belongs to the new item.
            Dim ev = Query("select erledigung from t_pm_evroot where bereich = 'UmweltmanagementRechtsregister' and statusnum < 40 and zuid = " & id)
            Assert.Equal(1, ev.Rows.Count)
            ' The expected due date is 31 October 2024, not the copied deadline 20251031.
            Assert.Equal(New Date(2024, 10, 31), CDate(ev.Rows(0)(0)))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CopyDefinitionCopiesGroupsAndItemsWithoutPlantItems()
        Dim form = StartHost()
        Try
            Dim view = DefinitionView(Plugin(form))
            Driving(Of GarlaRen.FRechtsregisterCopy)(
                Sub() view.cmdCopy.PerformClick(),
                Sub(f)
                    f.cbRegister.SelectedValue = 10
                    f.tbRegisterNeu.Text = "Abfall Kopie"
                    ' Plant data is left unticked, so the copy must carry no plant items.
                    f.chkCopyAnlagendaten.Checked = False
                    f.cmdSave.PerformClick()
                End Sub)
            ' The copy is found by its new name among berid 100 definitions; Rows(0) throws if it
            ' was not created.
            Dim id As Integer = CInt(Query("select autoid from t_umw_definitionen where berid = 100 and name = 'Abfall Kopie'").Rows(0)(0))
            Assert.Equal(2, Count("select 1 from t_umw_gruppen where berid = 110 and catalogid = " & id))
            ' Both group kinds, berid 110 and berid 120, get two groups each in the copy.
            Assert.Equal(2, Count("select 1 from t_umw_gruppen where berid = 120 and catalogid = " & id))
            Dim items = Query("select itemdefid from t_umw_items where berid = 130 and catalogidref = " & id)
            ' Only item 100 is copied as a berid 130 item of the new definition, with itemdefid
            ' 100.
            Assert.Equal({100}, items.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToArray())
            Assert.Contains("Abfall Kopie", Shown(view))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CopyDefinitionThatTheDatabaseRefusesShowsTheErrorAndStaysOpen()
        Dim form = StartHost()
        Try
            ' A database that refuses a second definition of the same name.
            Query("create unique index on t_umw_definitionen (name) where berid = 100")
            Dim view = DefinitionView(Plugin(form))
            ' ShowMessages is on so that the copy error reaches the texts. It is shared through
            ' the type, so Finally resets it.
            TORTERIO.LogHandler.ShowMessages = True
            Dim open As Boolean
            Dim texts = Driving(Of GarlaRen.FRechtsregisterCopy)(
                Sub() view.cmdCopy.PerformClick(),
                Sub(f)
                    f.cbRegister.SelectedValue = 10
                    ' The name of an existing definition, which the unique index refuses for a
                    ' second berid 100 row.
                    f.tbRegisterNeu.Text = "Rechtsregister Wasser"
                    f.cmdSave.PerformClick()
                    ' Visible is read inside the drive action, while the dialog is still shown, to
                    ' prove the failed save did not close it.
                    open = f.Visible
                End Sub)
            Assert.True(open)
            Assert.StartsWith("Fehler beim Kopieren", texts.Single())
        Finally
            TORTERIO.LogHandler.ShowMessages = False
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CopiedCatalogRefreshesTheViewAndClosingReloadsTheMainList()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            Dim row = RowIndex(uwm.dgInv, uwm.colInventarnr.Name, "100001")
            ' Site 100001 starts with a count of one in colAnz.
            Assert.Equal("1", CStr(uwm.dgInv.Rows(row).Cells(uwm.colAnz.Name).Value))
            Dim view = SiteView(uwm, "100001")
            Driving(Of GarlaRen.FRechtsregisterCopy)(
                Sub() view.cmdCopy.PerformClick(),
                Sub(f)
                    ' Source 1 is copied from the site's own catalogs view, not from the
                    ' definitions view.
                    f.cbRegister.SelectedValue = 1
                    f.tbRegisterNeu.Text = "Abfallwirtschaft Kopie"
                    f.cmdSave.PerformClick()
                End Sub)
            ' The copy is found by name and must hold three berid 4 items.
            Assert.Equal(3, Count("select 1 from t_umw_items where berid = 4 and catalogid = (select autoid from t_umw_definitionen where name = 'Abfallwirtschaft Kopie')"))
            Assert.Contains("Abfallwirtschaft Kopie", Shown(view))
            ' Dirty marks the view as changed. Closing the view then reloads the main list, and
            ' the site's count becomes 2.
            Assert.True(view.Dirty)
            view.cmdClose.PerformClick()
            Pump()
            ' The row is looked up again because the reload rebuilt the grid.
            row = RowIndex(uwm.dgInv, uwm.colInventarnr.Name, "100001")
            Assert.Equal("2", CStr(uwm.dgInv.Rows(row).Cells(uwm.colAnz.Name).Value))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DefinitionFootnoteIsShownAndSaved()
        Dim form = StartHost()
        Try
            Dim view = DefinitionView(Plugin(form))
            Dim before As String = Nothing
            Dim texts = Driving(Of GarlaRen.FFussnote)(
                Sub() ClickCell(view.dgRegister, RowIndex(view.dgRegister, view.colName.Name, Def10), view.colFussnote.Name),
                Sub(f)
                    ' The text is read before editing, to show the stored footnote was loaded into
                    ' the box.
                    before = f.tbFussnoten.Text
                    f.tbFussnoten.Text = "Quelle: RIS, Stand 2025"
                    f.cmdSave.PerformClick()
                    f.cmdClose.PerformClick()
                End Sub)
            Assert.Equal("Quelle: RIS", before)
            ' Only the save message appears; clicking Close afterwards raises nothing further.
            Assert.Equal({"Die Daten wurden erfolgreich gespeichert"}, texts.ToArray())
            ' The saved text is read straight from definition 10's row.
            Assert.Equal("Quelle: RIS, Stand 2025", CStr(Query("select footers from t_umw_definitionen where autoid = 10").Rows(0)(0)))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RegisterFootnoteShowsItsDefinitionsFootnoteReadOnly()
        Dim form = StartHost()
        Try
            Dim view = SiteView(Plugin(form), "100002")
            Dim text As String = Nothing
            Dim editable As Boolean = True
            Driving(Of GarlaRen.FFussnote)(
                Sub() ClickCell(view.dgRegister, RowIndex(view.dgRegister, view.colName.Name, Def10 & " - 2024"), view.colFussnote.Name),
                Sub(f)
                    text = f.tbFussnoten.Text
                    ' The footnote counts as editable if either the save button is visible or the
                    ' text box accepts input. Both must be off for a register.
                    editable = f.cmdSave.Visible OrElse Not f.tbFussnoten.ReadOnly
                    f.cmdClose.PerformClick()
                End Sub)
            ' The register made from definition 10 shows that definition's footnote.
            Assert.Equal("Quelle: RIS", text)
            Assert.False(editable)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AddGroupsAddsTopGroupSubGroupAndEntry()
        Dim form = StartHost()
        Try
            Dim view = DefinitionView(Plugin(form))
            Dim texts = Driving(Of GarlaRen.FAddGruppen)(
                Sub() ClickCell(view.dgRegister, RowIndex(view.dgRegister, view.colName.Name, "Rechtsregister Wasser"), view.colGruppe.Name),
                Sub(f)
                    f.TextBox1.Text = "Messungen"
                    ' Clicking the group cell of "Rechtsregister Wasser" opens the dialog that
                    ' adds a top group.
                    f.cmdAdd.PerformClick()
                    f.cmdClose.PerformClick()
                End Sub)
            Assert.Equal({"Der Eintrag wurde hinzugefügt"}, texts.ToArray())
            Assert.True(view.Dirty)
            ' The new top group's autoid is taken as the parent of the sub group added next.
            Dim og As Integer = CInt(Query("select autoid from t_umw_gruppen where berid = 110 and catalogid = 11 and name = 'Messungen'").Rows(0)(0))
            ' Nothing in the program opens the sub group and entry modes; they are opened here as the view opens the first.
            Dim ds = TORTERIO.XMLStructure.XMLProject.ActiveProject.GetDataSource("DRARALIO_SqlServer")
            ' Each call opens a new dialog for definition 11 with a top group id and a sub group
            ' id. With sub group 0 the dialog adds a sub group under the top group; with both ids
            ' it adds an entry.
            Dim add = Sub(ogrp As Integer, ugrp As Integer, name As String)
                          Driving(Of GarlaRen.FAddGruppen)(
                              Sub()
                                  Dim dlg As New GarlaRen.FAddGruppen(ds, 11, ogrp, ugrp)
                                  ' Shown with the view as owner, the same way the view shows the
                                  ' first dialog.
                                  dlg.ShowDialog(view)
                              End Sub,
                              Sub(f)
                                  f.TextBox1.Text = name
                                  f.cmdAdd.PerformClick()
                                  f.cmdClose.PerformClick()
                              End Sub)
                      End Sub
            add(og, 0, "Grenzwerte")
            Assert.Equal(1, Count("select 1 from t_umw_gruppen where berid = 120 and catalogid = 11 and ogrpid = " & og & " and name = 'Grenzwerte'"))
            ' Top group 12 with sub group 22 adds an entry, which is expected to be numbered '3'.
            add(12, 22, "Messprotokoll führen")
            Dim item = Query("select nr from t_umw_items where berid = 130 and catalogidref = 11 and catalogoid = 12 and cataloguid = 22 and relevanteverpflichtung = 'Messprotokoll führen'")
            Assert.Equal("3", CStr(item.Rows(0)(0)))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AddGroupsWithoutANameAddsNothing()
        Dim form = StartHost()
        Try
            Dim view = DefinitionView(Plugin(form))
            Dim before = Count("select 1 from t_umw_gruppen")
            Dim texts = Driving(Of GarlaRen.FAddGruppen)(
                Sub() ClickCell(view.dgRegister, RowIndex(view.dgRegister, view.colName.Name, "Rechtsregister Wasser"), view.colGruppe.Name),
                Sub(f)
                    ' Add is clicked while the name box is still empty.
                    f.cmdAdd.PerformClick()
                    f.cmdClose.PerformClick()
                End Sub)
            Assert.Empty(texts)
            Assert.Equal(before, Count("select 1 from t_umw_gruppen"))
            ' No message, no new group and an unchanged view: the empty name was ignored entirely.
            Assert.False(view.Dirty)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ItemColourAndKeywordAreSaved()
        Dim form = StartHost()
        Try
            ' An item whose id is that of the sub group row "AWG 2002" (20) in the grid.
            Query("insert into t_umw_items (autoid, berid, catalogid, itemcolor, schlagwort) values (20, 4, 2, -65536, 'Wichtig')")
            Dim view = DefinitionView(Plugin(form))
            Dim texts = Driving(Of GarlaRen.FItemFaerbung)(
                Sub() view.cmdFaerbung.PerformClick(),
                Sub(f)
                    ' Choosing definition 10 fills the grid with its items.
                    f.cmbFromDef.SelectedValue = 10
                    Dim grid = f.dgZuweisung
                    Dim r = RowIndex(grid, f.colAutoid.Name, "100")
                    grid.Rows(r).Cells(f.colSchlagwort.Name).Value = "Prüfen"
                    ' A left double click on the colour cell. It is raised through the grid's
                    ' protected OnCellMouseDoubleClick by reflection, since DataGridView has no
                    ' public method that raises it.
                    Dim e As New DataGridViewCellMouseEventArgs(grid.Columns(f.colColorName.Name).Index, r, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
                    GetType(DataGridView).GetMethod("OnCellMouseDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, New Object() {e})
                    f.cmdSpeichern.PerformClick()
                    f.cmdClose.PerformClick()
                End Sub)
            ' Last, because other texts may come before the save message.
            Assert.Equal("Speichern erfolgreich", texts.Last())
            Dim items = Query("select autoid, itemcolor, coalesce(schlagwort, '') from t_umw_items where autoid in (100, 101) order by autoid")
            ' Item 100 is expected with black, as the double click sets it, and with the new
            ' keyword. Item 101 is expected at -256 with no keyword.
            Assert.Equal({"100|" & Drawing.Color.Black.ToArgb() & "|Prüfen", "101|-256|"},
                         items.Rows.Cast(Of DataRow)().Select(Function(x) String.Join("|", x.ItemArray)).ToArray())
            Assert.Equal("-65536|Wichtig", String.Join("|", Query("select itemcolor, schlagwort from t_umw_items where autoid = 20").Rows(0).ItemArray))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ParagraphAssignmentCopiesTheTickedItemWithItsGroups()
        Dim form = StartHost()
        Try
            Dim view = DefinitionView(Plugin(form))
            Dim texts = Driving(Of GarlaRen.FZuweisung)(
                Sub() view.cmdZuweisung.PerformClick(),
                Sub(f)
                    f.cmbFromDef.SelectedValue = 10
                    f.cmbToDef.SelectedValue = 11
                    ' Only item 100 is ticked for copying from definition 10 to definition 11.
                    f.dgZuweisung.Rows(RowIndex(f.dgZuweisung, f.colAutoid.Name, "100")).Cells(f.colSelected.Name).Value = True
                    f.cmdZuweisen.PerformClick()
                    f.cmdClose.PerformClick()
                End Sub)
            Assert.Equal({"Import ist erfolgreich"}, texts.ToArray())
            ' Joins the copied item to its top and sub group, requires the sub group to belong to
            ' that top group, and keeps everything within definition 11.
            Dim item = Query("select og.name, ug.name, i.paragraph from t_umw_items i join t_umw_gruppen og on og.autoid = i.catalogoid " &
                             "join t_umw_gruppen ug on ug.autoid = i.cataloguid and ug.ogrpid = og.autoid " &
                             "where i.berid = 130 and i.catalogidref = 11 and og.catalogid = 11 and i.relevanteverpflichtung = 'Abfälle getrennt sammeln'")
            ' Exactly one copy, with group names and paragraph taken over from the source item.
            Assert.Equal({"Abfallrecht allgemein|AWG 2002|§ 15 AWG 2002"}, item.Rows.Cast(Of DataRow)().Select(Function(x) String.Join("|", x.ItemArray)).ToArray())
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ParagraphAssignmentWithoutTwoRegistersOrATickCopiesNothing()
        Dim form = StartHost()
        Try
            Dim view = DefinitionView(Plugin(form))
            Dim before = Count("select 1 from t_umw_items")
            Dim texts = Driving(Of GarlaRen.FZuweisung)(
                Sub() view.cmdZuweisung.PerformClick(),
                Sub(f)
                    f.cmbFromDef.SelectedValue = 10
                    ' Source and target are the same register, which is refused with a message.
                    f.cmbToDef.SelectedValue = 10
                    f.dgZuweisung.Rows(RowIndex(f.dgZuweisung, f.colAutoid.Name, "100")).Cells(f.colSelected.Name).Value = True
                    f.cmdZuweisen.PerformClick()
                    f.cmbToDef.SelectedValue = 11
                    f.dgZuweisung.Rows(RowIndex(f.dgZuweisung, f.colAutoid.Name, "100")).Cells(f.colSelected.Name).Value = False
                    ' Different registers but no tick: nothing is copied and no further text
                    ' appears, since only one text is expected.
                    f.cmdZuweisen.PerformClick()
                    f.cmdClose.PerformClick()
                End Sub)
            Assert.Equal({"Bitte wählen Sie unterschiedliche Register aus."}, texts.ToArray())
            Assert.Equal(before, Count("select 1 from t_umw_items"))
        Finally
            form.Close()
        End Try
    End Sub
End Class
