Imports TORTERIO.BLL

''' <summary>
''' The WinForms dialogs that the WPF catalog and register editors open, each opened with the
''' arguments its WPF caller passes (CatalogGrid, CatalogRightsGrid), after the host has started the plug-in.
''' </summary>
<Collection("UI")>
Public Class EditorDialogTests
    ''' <summary>
    ''' Looked up again from the active project on every call, so it is only used after StartHost
    ''' has run. Every dialog in this class is built on this source, which is how rows inserted
    ''' through Query reach the dialogs.
    ''' </summary>
    Private Shared Function DataSource() As TORTERIO.XMLStructure.TORTERIODataSource
        Return TORTERIO.XMLStructure.XMLProject.ActiveProject.GetDataSource("DRARALIO_SqlServer")
    End Function

    ''' <summary>
    ''' Takes the first column of the first row, so it serves count(*), single-value selects and
    ''' "insert … returning autoid" alike. An empty result makes Rows(0) throw, and a database null
    ''' comes back as an empty string through Convert.ToString.
    ''' </summary>
    Private Shared Function Scalar(ByVal sql As String) As String
        Return Convert.ToString(Query(sql).Rows(0)(0))
    End Function

    <Fact>
    Public Sub TransferMovesTheCatalogItemAndRenumbersBothGroups()
        Dim form = StartHost()
        Try
            ' A fresh target: a catalog, one group in it and one item numbered '1' in that group.
            ' The moved copy must therefore be numbered after that item.
            Dim cat As String = Scalar("insert into t_umw_definitionen (berid, name, liegid, oeffentlich) values (2, 'Eigener Katalog', '100001', 0) returning autoid")
            Dim grp As String = Scalar("insert into t_umw_gruppen (berid, catalogid, name, sortierung) values (3, " & cat & ", 'Eigene Gruppe', '1') returning autoid")
            Query("insert into t_umw_items (berid, catalogid, catalogoid, nr, sortierung, massnahmen) values (4, " & cat & ", " & grp & ", '1', '1', 'vorhanden')")
            ' CatalogGrid.OnTransferItem: the item's catalog, group and id
            Dim item = FMUmweltLayer.SelectItems(1, 1, DataSource()).First()
            ' Item 1 of catalog 1 is the source; its catalog, group and id are handed over
            ' unchanged.
            Dim dlg As New GarlaRen.FTransferCatalogItem(DataSource(), item.CatalogId, item.CatalogGroupId, item.Id)
            Dim result As DialogResult
            Driving(Of GarlaRen.FTransferCatalogItem)(Sub() result = dlg.ShowDialog(),
                    Sub(f)
                        ' The catalog is chosen before the group, because the group list depends
                        ' on the chosen catalog, as the load-failure test below shows. Both are
                        ' set by the autoids just returned.
                        dlg.cmbCatalogs.SelectedValue = CInt(cat)
                        dlg.cmbGroups.SelectedValue = CInt(grp)
                        ' Ticking delete-source turns the copy into a move. The source row is then
                        ' expected to be marked with status 'del' rather than removed.
                        dlg.chkDeleteSrc.Checked = True
                        dlg.cmdOK.PerformClick()
                    End Sub)
            Assert.Equal(DialogResult.OK, result)
            ' The copy is found by its measures text in the new group, with no status. It is
            ' expected at nr '2' because the group already held an item numbered '1'.
            Dim moved = Query("select nr from t_umw_items where berid = 4 and catalogoid = " & grp & " and massnahmen = 'Sammelbehälter je Stockwerk' and status is null")
            Assert.Equal("2", Convert.ToString(moved.Rows.Cast(Of DataRow).Single()(0)))
            Assert.Equal("del", Scalar("select status from t_umw_items where autoid = " & item.Id))
            ' Item 2 is expected at nr '1', which is the renumbering of the group the moved item
            ' left.
            Assert.Equal("1", Scalar("select nr from t_umw_items where autoid = 2"))
        Finally
            ' Closed in Finally, so the host form is closed whether or not an assertion fails.
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TransferIntoACatalogWithoutGroupsIsRefused()
        Dim form = StartHost()
        Try
            ' A catalog with no groups at all. The dialog below is opened for item 1 of catalog 1,
            ' group 1, and then pointed at it.
            Dim cat As String = Scalar("insert into t_umw_definitionen (berid, name, liegid, oeffentlich) values (2, 'Leerer Katalog', '100001', 0) returning autoid")
            ' The item count is taken before the attempt, so the assertion can show that nothing
            ' was inserted.
            Dim before As String = Scalar("select count(*) from t_umw_items")
            Dim dlg As New GarlaRen.FTransferCatalogItem(DataSource(), 1, 1, 1)
            Dim result As DialogResult
            Dim texts = Driving(Of GarlaRen.FTransferCatalogItem)(Sub() result = dlg.ShowDialog(),
                                Sub(f)
                                    dlg.cmbCatalogs.SelectedValue = CInt(cat)
                                    ' OK is clicked with no group available. The dialog reports
                                    ' the error and stays open, so Cancel is what ends ShowDialog,
                                    ' and Cancel is the result asserted.
                                    dlg.cmdOK.PerformClick()
                                    dlg.cmdCancel.PerformClick()
                                End Sub)
            Assert.Equal(DialogResult.Cancel, result)
            Assert.Equal("Fehler beim Übertragen des Eintrags!" & vbNewLine & "Bitte wählen Sie eine Gruppe des Zielkatalogs.", texts.Single())
            Assert.Equal(before, Scalar("select count(*) from t_umw_items"))
            ' coalesce turns a null status into '' so it can be compared. The refused transfer
            ' must neither copy the item nor mark the source.
            Assert.Equal("", Scalar("select coalesce(status, '') from t_umw_items where autoid = 1"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TransferOffersNoGroupWhenTheChosenCatalogsGroupsCannotBeLoaded()
        Dim form = StartHost()
        Try
            ' The first new catalog owns a group and the second owns none. Switching from one to
            ' the other makes the dialog load groups again.
            Dim cat As String = Scalar("insert into t_umw_definitionen (berid, name, liegid, oeffentlich) values (2, 'Eigener Katalog', '100001', 0) returning autoid")
            Query("insert into t_umw_gruppen (berid, catalogid, name, sortierung) values (3, " & cat & ", 'Eigene Gruppe', '1')")
            Dim other As String = Scalar("insert into t_umw_definitionen (berid, name, liegid, oeffentlich) values (2, 'Zweiter Katalog', '100001', 0) returning autoid")
            Dim dlg As New GarlaRen.FTransferCatalogItem(DataSource(), 1, 1, 1)
            ' With ShowMessages on, the load error appears as a message and so lands in the
            ' returned texts. The flag is set on the type, so it is shared and is reset in
            ' Finally.
            TORTERIO.LogHandler.ShowMessages = True
            Dim enabled As Boolean
            Dim texts = Driving(Of GarlaRen.FTransferCatalogItem)(Sub() dlg.ShowDialog(),
                                Sub(f)
                                    dlg.cmbCatalogs.SelectedValue = CInt(cat)
                                    ' the database fails while the next catalog's groups are loaded
                                    Query("alter table t_umw_gruppen rename to t_umw_gruppen_weg")
                                    dlg.cmbCatalogs.SelectedValue = CInt(other)
                                    ' The table gets its old name back as soon as the second
                                    ' selection is made, while the dialog is still open, so later
                                    ' tests find the schema intact.
                                    Query("alter table t_umw_gruppen_weg rename to t_umw_gruppen")
                                    ' Enabled is read before Cancel closes the dialog. It must be
                                    ' False, so that no transfer can start after a failed group
                                    ' load.
                                    enabled = dlg.cmdOK.Enabled
                                    dlg.cmdCancel.PerformClick()
                                End Sub)
            Assert.False(enabled)
            ' Only the start of the message is fixed; the rest of the text is not checked.
            Assert.StartsWith("Fehler beim Laden der Gruppen", texts.Single())
        Finally
            TORTERIO.LogHandler.ShowMessages = False
            form.Close()
        End Try
    End Sub

    ''' <summary>Opens FQuittiert as the grids do and clicks "Meinen Eintrag quittieren"; returns the message texts.</summary>
    Private Shared Function Acknowledging(ByVal itemId As Integer, ByVal register As Boolean, ParamArray answers As DialogResult()) As List(Of String)
        ' itemId is the item's DbId, and register switches between register mode (True) and
        ' catalog mode (False). The answers go to the messages in the order they appear: first the
        ' confirmation, then a refusal if there is one.
        Dim dlg As New GarlaRen.FQuittiert(DataSource(), itemId, register)
        Return Driving(Of GarlaRen.FQuittiert)(Sub() dlg.ShowDialog(),
                       Sub(f)
                           dlg.cmdQuittieren.PerformClick()
                           ' Close is clicked after the acknowledgement, so ShowDialog returns
                           ' whether the click succeeded or was refused.
                           dlg.cmdClose.PerformClick()
                       End Sub, answers)
    End Function

    <Fact>
    Public Sub AcknowledgingACatalogItemStoresTheUsersPnrAndClosesTheItem()
        Dim form = StartHost()
        Try
            ' CatalogGrid.OnQuittiertSelect: the item's DbId, catalog mode; item 1 names the user (1000001) alone
            Dim item = FMUmweltLayer.SelectItems(1, 1, DataSource()).First()
            ' Yes answers the confirmation. The single expected text shows that no refusal or
            ' error followed.
            Dim texts = Acknowledging(item.DbId, False, DialogResult.Yes)
            Assert.Equal({"Wollen Sie Ihre Einträge wirklich quittieren?. "}, texts)
            ' string_agg joins every stored row for the item, so the result is exactly one row
            ' holding the user's number.
            Assert.Equal("1000001", Scalar("select string_agg(pnr, ';') from t_umw_items_quittiert where itemautoid = " & item.DbId))
            Dim row = Query("select quittiert, ueberpruefungabgeschlossen, durchgefuehrt from t_umw_items where autoid = " & item.DbId).Rows(0)
            ' Closing the item sets quittiert to '1', the check flag to 'Ja' and the done date to
            ' today in yyyyMMdd form.
            Assert.Equal({"1", "Ja", Date.Today.ToString("yyyyMMdd")}, row.ItemArray.Select(Function(v) Convert.ToString(v)).ToArray())
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AcknowledgingIsRefusedForOthersItemsAndForASecondTime()
        Dim form = StartHost()
        Try
            ' Catalog item 2 names only 1000002.
            Dim texts = Acknowledging(2, False, DialogResult.Yes, DialogResult.OK)
            Assert.Equal("Sie sind kein Bearbeiter/Verantwortung von diesen Datensätzen.", texts.Last())
            Assert.Equal("0", Scalar("select count(*) from t_umw_items_quittiert where itemautoid = 2"))
            ' The first acknowledgement of item 1 succeeds, so the second run for the same item is
            ' refused as already done and the count stays 1.
            Acknowledging(1, False, DialogResult.Yes)
            texts = Acknowledging(1, False, DialogResult.Yes, DialogResult.OK)
            Assert.Equal("Datensatz wurde von Ihnen bereits abgeschlossen ", texts.Last())
            Assert.Equal("1", Scalar("select count(*) from t_umw_items_quittiert where itemautoid = 1"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AcknowledgingIsRefusedWhenTheUsersPnrIsOnlyPartOfAListedPnr()
        Dim form = StartHost()
        Try
            ' Catalog item 2 names only 11000001, which contains the user's 1000001.
            Query("update t_umw_items set verantwortung = '11000001;' where autoid = 2")
            Dim texts = Acknowledging(2, False, DialogResult.Yes, DialogResult.OK)
            Assert.Equal("Sie sind kein Bearbeiter/Verantwortung von diesen Datensätzen.", texts.Last())
            Assert.Equal("0", Scalar("select count(*) from t_umw_items_quittiert where itemautoid = 2"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AcknowledgingARegisterItemClosesItOnceAllEditorsHaveAcknowledged()
        Dim form = StartHost()
        Try
            ' CatalogRightsGrid.OnQuittiertSelect: the DbId of the register item (site register 20, definition 10).
            ' Item 200 names 1000001 and 1000002, who has acknowledged already.
            Dim items = FMUmweltRechtsregisterLayer.SelectItemsLieg(10, 20, 10, 20, Nothing, False, DataSource(), False, "")
            ' ItemIdRef 100 picks the register item made from definition item 100. Single throws
            ' if the register holds it more than once.
            Dim item = items.Single(Function(i) i.ItemIdRef = 100)
            Acknowledging(item.DbId, True, DialogResult.Yes)
            ' Ordered by creation time, the earlier acknowledgement of 1000002 comes first and the
            ' new one of 1000001 last. With every named editor in, the item is closed.
            Assert.Equal("1000002;1000001", Scalar("select string_agg(pnr, ';' order by crdat) from t_umw_items_quittiert where itemautoid = " & item.DbId))
            Dim row = Query("select quittiert, ueberpruefungabgeschlossen, durchgefuehrt from t_umw_items where autoid = " & item.DbId).Rows(0)
            Assert.Equal({"1", "Ja", Date.Today.ToString("yyyyMMdd")}, row.ItemArray.Select(Function(v) Convert.ToString(v)).ToArray())
            ' Item 204 of register 22 gets a second editor who has not acknowledged: it stays open.
            Query("update t_umw_items set bearbeiter = '1000001;1000003;' where autoid = 204")
            ' Only 1000001 of the two editors acknowledges. A row for 1000001 is stored, but
            ' quittiert stays '0'.
            Acknowledging(204, True, DialogResult.Yes)
            Assert.Equal("1", Scalar("select count(*) from t_umw_items_quittiert where itemautoid = 204 and pnr = '1000001'"))
            Assert.Equal("0", Scalar("select quittiert from t_umw_items where autoid = 204"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SiteAssignmentStoresTheTickedSitesOfADefinitionItem()
        Dim form = StartHost()
        Try
            ' CatalogRightsGrid.OnLiegZuw: a reference item of definition 11 (item 103, assigned to 100001-001)
            Dim item = FMUmweltRechtsregisterLayer.SelectItems(11, 12, 22, Nothing, DataSource(), "", False, False).Single(Function(i) i.DbId = 103)
            ' A reference item of definition 11 with UmwItems mode. The site list it writes ends
            ' up in t_umw_items.liegid, as the assertion below reads.
            Dim dlg As New GarlaRen.FLiegItemZuw(DataSource(), item, Nothing, GarlaRen.FLiegItemZuw.TableModes.UmwItems)
            dlg.Text = "Zuweisung Liegenschaften"
            Dim result As DialogResult
            Driving(Of GarlaRen.FLiegItemZuw)(Sub() result = dlg.ShowDialog(),
                    Sub(f)
                        ' the tick, then the click that commits it
                        Dim row As Integer = RowIndex(dlg.dgZuw, "colRkvId", "100002")
                        dlg.dgZuw.Rows(row).Cells("colCHK").Value = True
                        ClickCell(dlg.dgZuw, row, "colCHK")
                        dlg.cmdSave.PerformClick()
                    End Sub)
            Assert.Equal(DialogResult.OK, result)
            ' The ticked site is appended after the existing one, separated by a comma.
            Assert.Equal("100001-001,100002", Scalar("select liegid from t_umw_items where autoid = 103"))
        Finally
            form.Close()
        End Try
    End Sub

    ''' <summary>Opens FSortierung for definition 10 as CatalogRightsGrid.OnClickSortierung does.</summary>
    Private Shared Function Sorting(ByVal drive As Action(Of GarlaRen.FSortierung), ParamArray answers As DialogResult()) As List(Of String)
        ' Every sorting test works on definition 10, whose items 100, 101 and 102 are the rows
        ' looked up in the grid.
        Dim dlg As New GarlaRen.FSortierung(DataSource(), 10)
        dlg.StartPosition = FormStartPosition.CenterParent
        ' No type argument is given here; Driving's dialog type is inferred from drive, which is
        ' an Action(Of FSortierung).
        Return Driving(Sub() dlg.ShowDialog(), drive, answers)
    End Function

    Private Shared Function ItemIds(ByVal grid As DataGridView) As List(Of String)
        ' Reads colItemID of each row in grid order, so comparing indexes shows the displayed
        ' order after a save.
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells("colItemID").Value)).ToList()
    End Function

    <Fact>
    Public Sub SortingStoresTheNewOrderOfTheDefinitionItems()
        Dim form = StartHost()
        Try
            Dim order As List(Of String) = Nothing
            Dim texts = Sorting(Sub(f)
                                    Dim grid = f.dgStammdaten
                                    ' The new sort value is set as text in the cell. After saving
                                    ' with 5, item 100 is expected below item 101.
                                    grid.Rows(RowIndex(grid, "colItemID", "100")).Cells("colItemSortierung").Value = "5"
                                    ' leaving the row ends its edit, as a user's click elsewhere does
                                    grid.CurrentCell = grid.Rows(RowIndex(grid, "colItemID", "102")).Cells("colOGrpName")
                                    ' The order is read after the save, so it reflects the grid as
                                    ' the save left it.
                                    f.cmdSave.PerformClick()
                                    order = ItemIds(grid)
                                End Sub, DialogResult.OK)
            ' The single OK answer dismisses the success message, which is also the only text.
            Assert.Equal({"Speichern erfolgreich"}, texts)
            Assert.Equal("5", Scalar("select sortierung from t_umw_items where autoid = 100"))
            Assert.True(order.IndexOf("100") > order.IndexOf("101"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SortAssignmentMovesAnItemToAnotherGroup()
        Dim form = StartHost()
        Try
            Dim group As String = Nothing
            Sorting(Sub(f)
                        Dim grid = f.dgStammdaten
                        ' A nested Driving: clicking the edit cell of item 100 opens the sort
                        ' assignment dialog from inside the sorting dialog. Its OK answer goes to
                        ' that inner dialog's message.
                        Driving(Of GarlaRen.FSortZuw)(Sub() ClickCell(grid, RowIndex(grid, "colItemID", "100"), "colEdit"),
                                                      Sub(zuw)
                                                          ' Only the top group is chosen, and the sub group is
                                                          ' left as the dialog offers it. Top group 11 with
                                                          ' sub group 21 is what gets stored.
                                                          zuw.cmbObergrp.SelectedValue = 11
                                                          zuw.cmdSave.PerformClick()
                                                      End Sub, DialogResult.OK)
                        ' Read after the inner dialog has closed, to show that the sorting grid
                        ' already displays the new group name.
                        group = Convert.ToString(grid.Rows(RowIndex(grid, "colItemID", "100")).Cells("colOGrpName").Value)
                    End Sub)
            Assert.Equal("11|21", Scalar("select catalogoid || '|' || cataloguid from t_umw_items where autoid = 100"))
            Assert.Equal("Gefährliche Abfälle", group)
        Finally
            form.Close()
        End Try
    End Sub
End Class
