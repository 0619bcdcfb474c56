Imports GarlaRen

''' <summary>A site's assignment of register definition items (FZuwLieg, FZuwLiegObjekttyp) from the main list.</summary>
<Collection("UI")>
Public Class SiteAssignmentTests
    ''' <summary>Clicks the assignment cell of a site in the main list; returns the assignment window it shows.</summary>
    Private Shared Function OpenAssignment(ByVal form As Host.HostForm, ByVal rkvId As String) As FZuwLieg
        Dim uwm = Plugin(form)
        ' For site 100003, chkAnzeige is toggled before the row is looked up, because RowIndex
        ' throws ArgumentException when no row in the list carries the number.
        If rkvId = "100003" Then uwm.chkAnzeige.Checked = Not uwm.chkAnzeige.Checked : Pump()
        ClickCell(uwm.dgInv, RowIndex(uwm.dgInv, uwm.colInventarnr.Name, rkvId), uwm.colZuw.Name)
        ' Single fails when the click opened no assignment window, or when one from an earlier
        ' step is still open.
        Return Application.OpenForms.OfType(Of FZuwLieg)().Single()
    End Function

    Private Shared Sub CloseAll(ByVal form As Host.HostForm)
        ' The forms are first copied into a list, because closing a form changes
        ' Application.OpenForms during the loop.
        For Each f As Form In Application.OpenForms.OfType(Of FZuwLieg)().ToList()
            f.Close()
        Next
        form.Close()
    End Sub

    ''' <summary>A mouse click on a check box cell: the grid takes the focus and the cell becomes current, then it is clicked.</summary>
    Private Shared Sub Tick(ByVal grid As DataGridView, ByVal row As Integer, ByVal column As String)
        grid.Focus()
        grid.CurrentCell = grid.Rows(row).Cells(column)
        ClickCell(grid, row, column)
    End Sub

    ''' <summary>A mouse click on a button: it takes the focus (the grid commits its edit), then it is clicked.</summary>
    Private Shared Sub Press(ByVal button As Button)
        button.Focus()
        ' The pump between focus and click lets the focus events run, so the grid commits a
        ' pending check-box edit before the click handler reads the grid.
        Pump()
        button.PerformClick()
        Pump()
    End Sub

    ''' <summary>A right click on the grid (it takes the focus), then a click on an item of its context menu.</summary>
    Private Shared Sub Use(ByVal grid As DataGridView, ByVal menuItem As ToolStripMenuItem)
        grid.Focus()
        menuItem.PerformClick()
        Pump()
    End Sub

    ''' <summary>
    ''' Column returns one text per item, in autoid order. Coalesce turns a null into an empty
    ''' string, so the expected arrays write a missing value as "". The default filter selects the
    ''' items of definition 130.
    ''' </summary>
    Private Shared Function Column(ByVal name As String, Optional ByVal where As String = "berid = 130") As String()
        Return Query("select coalesce(" & name & "::text, '') from t_umw_items where " & where & " order by autoid").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray()
    End Function

    <Fact>
    Public Sub AssignmentCellShowsTheSiteAndTheItemsWithTheirState()
        Dim form = StartHost()
        Try
            Dim f = OpenAssignment(form, "100002")
            Assert.True(f.Visible)
            Assert.Contains("Bauhof Wels", f.lbLiegenschaft.Text)
            Assert.EndsWith("(100002)", f.lbLiegenschaft.Text)
            Dim rows = f.dgZuw.Rows.Cast(Of DataGridViewRow)()
            Assert.Equal({"§ 15 AWG 2002", "§ 17 AWG 2002", "§ 4 AVV"}, rows.Select(Function(r) CStr(r.Cells("colParagraph").Value)).ToArray())
            ' Only the first item starts ticked for site 100002; the next test builds on this.
            Assert.Equal({1, 0, 0}, rows.Select(Function(r) CInt(r.Cells("colCHK").Value)).ToArray())
            ' Choosing definition 11 reloads the grid with that definition's items, which is two
            ' rows here.
            f.cmbRechtsregisterdef.SelectedValue = 11
            Pump()
            Assert.Equal({"§ 32 WRG 1959", "§ 134 WRG 1959"}, f.dgZuw.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("colParagraph").Value)).ToArray())
        Finally
            CloseAll(form)
        End Try
    End Sub

    <Fact>
    Public Sub TickingAndUntickingItemsIsSaved()
        Dim form = StartHost()
        Try
            Dim f = OpenAssignment(form, "100002")
            Tick(f.dgZuw, 0, "colCHK")
            Tick(f.dgZuw, 1, "colCHK")
            Press(f.cmdSave)
            ' Tick flips a box, so row 0 goes from 1 to 0 and row 1 from 0 to 1. The saved site
            ' number is added after the existing one with a comma, which gives "100001,100002".
            Assert.Equal({"100001", "100001,100002", "", "100001-001", ""}, Column("liegid"))
            ' The release flag is written at once.
            Tick(f.dgZuw, 2, "colFreigegeben")
            ' No save is pressed here, so this value was stored by the tick itself.
            Assert.Equal({"1", "1", "0", "1", "0"}, Column("freigegeben"))
        Finally
            CloseAll(form)
        End Try
    End Sub

    <Fact>
    Public Sub MenuTicksInvertNoneAndAll()
        Dim form = StartHost()
        Try
            Dim f = OpenAssignment(form, "100001")
            Use(f.dgZuw, f.cmnUmkehr)
            Press(f.cmdSave)
            ' The filter picks items 100 to 102 in autoid order. For site 100001, the invert menu
            ' flips each tick, and the save applies the flipped state to each item.
            Assert.Equal({"100002", "", "100001"}, Column("liegid", "autoid in (100, 101, 102)"))
            Use(f.dgZuw, f.cmnKeine)
            Press(f.cmdSave)
            Assert.Equal({"100002", "", ""}, Column("liegid", "autoid in (100, 101, 102)"))
            Use(f.dgZuw, f.cmnAlle)
            Press(f.cmdSave)
            ' The site is appended at the end of an existing list, as in "100002,100001", not
            ' sorted into it.
            Assert.Equal({"100002,100001", "100001", "100001"}, Column("liegid", "autoid in (100, 101, 102)"))
        Finally
            CloseAll(form)
        End Try
    End Sub

    <Fact>
    Public Sub ReleaseMenuInvertsNoneAndAll()
        Dim form = StartHost()
        Try
            Dim f = OpenAssignment(form, "100002")
            Tick(f.dgZuw, 1, "colFreigegeben")
            ' Moving the current cell to another column ends the edit of the release cell before
            ' the menu runs.
            f.dgZuw.CurrentCell = f.dgZuw.Rows(0).Cells("colParagraph")
            Use(f.dgZuw, f.cmsFUmkehr)
            ' The fourth value stays 1 and the fifth stays 0 through all three menus, so the menus
            ' change only the items shown in this window.
            Assert.Equal({"0", "1", "0", "1", "0"}, Column("freigegeben"))
            Use(f.dgZuw, f.cmsFKeine)
            Assert.Equal({"0", "0", "0", "1", "0"}, Column("freigegeben"))
            Use(f.dgZuw, f.cmsFAlle)
            Assert.Equal({"1", "1", "1", "1", "0"}, Column("freigegeben"))
        Finally
            CloseAll(form)
        End Try
    End Sub

    <Fact>
    Public Sub SavingAfterTheReleaseOrTickMenuListsTheSiteOnce()
        Dim form = StartHost()
        Try
            Dim f = OpenAssignment(form, "100002")
            Use(f.dgZuw, f.cmsFAlle)
            Press(f.cmdSave)
            ' Choosing All in the release menu and then saving leaves the ticks as they were,
            ' apart from the saved site list. The first entry keeps a single "100002".
            Assert.Equal({"100001,100002", "100001", "", "100001-001", ""}, Column("liegid"))
            Use(f.dgZuw, f.cmnAlle)
            Press(f.cmdSave)
            ' After All in the tick menu, each entry holds 100002 once; the first entry gains no
            ' second copy.
            Assert.Equal({"100001,100002", "100001,100002", "100002", "100001-001", ""}, Column("liegid"))
        Finally
            CloseAll(form)
        End Try
    End Sub

    <Fact>
    Public Sub ObjectTypesOfAnItemAreChangedAndSaved()
        Dim form = StartHost()
        Try
            Dim f = OpenAssignment(form, "100003")
            ' The cell click opens the object-type dialog, and the lambda works inside it. The
            ' assertions after the call run only once the dialog has closed.
            Driving(Of FZuwLiegObjekttyp)(
                Sub() ClickCell(f.dgZuw, 0, "colObjektzuw"),
                Sub(d)
                    Assert.Equal({"Amtsgebäude", "Bauhof"}, d.dgZuw.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("colObjekttyp").Value)).ToArray())
                    Tick(d.dgZuw, 1, "colCHK")
                    ' The type must be selected in the combo before cmdAdd, which adds the
                    ' selected type to the list.
                    d.cbObjekttypen.SelectedValue = "Straßenmeisterei"
                    Press(d.cmdAdd)
                    Press(d.cmdSave)
                    Press(d.cmdExit)
                End Sub)
            ' Unticking Bauhof and adding Straßenmeisterei leaves "Amtsgebäude,Straßenmeisterei"
            ' stored as one comma-joined text.
            Assert.Equal({"Amtsgebäude,Straßenmeisterei"}, Column("objekttyp", "autoid = 100"))
            ' The assignment window reloads: the item now counts for the site through its object type.
            Assert.Equal(1, CInt(f.dgZuw.Rows(0).Cells("colCHK").Value))
            Assert.Equal("Amtsgebäude,Straßenmeisterei", f.dgZuw.Rows(0).Cells("colObjekttyp").Value)
        Finally
            CloseAll(form)
        End Try
    End Sub

    <Fact>
    Public Sub NothingChangedOrClosedWithoutSavingWritesNothing()
        Dim form = StartHost()
        Try
            ' The site lists are captured before any change, and each of the three cases below is
            ' compared with them.
            Dim before = Column("liegid")
            Dim f = OpenAssignment(form, "100002")
            ' Ticked and unticked again, then saved.
            Tick(f.dgZuw, 1, "colCHK")
            Tick(f.dgZuw, 1, "colCHK")
            Press(f.cmdSave)
            Assert.Equal(before, Column("liegid"))
            ' Object types changed, then closed without saving.
            Driving(Of FZuwLiegObjekttyp)(
                Sub() ClickCell(f.dgZuw, 0, "colObjektzuw"),
                Sub(d)
                    Tick(d.dgZuw, 0, "colCHK")
                    ' Closing with a pending change asks exactly one question. Answering No
                    ' discards the change, which the next assertion checks in the database.
                    Dim asked = Answering(Sub() Press(d.cmdExit), DialogResult.No)
                    Assert.Single(asked)
                End Sub)
            Assert.Equal({"Amtsgebäude,Bauhof"}, Column("objekttyp", "autoid = 100"))
            ' Ticked, then the window is closed without saving.
            Tick(f.dgZuw, 2, "colCHK")
            Press(f.cmdExit)
            ' The exit button hides the window without a question, and the site lists stay
            ' unchanged.
            Assert.False(f.Visible)
            Assert.Equal(before, Column("liegid"))
        Finally
            CloseAll(form)
        End Try
    End Sub

    <Fact>
    Public Sub ItemTickedThroughItsObjectTypeIsNotSaved()
        Dim form = StartHost()
        Try
            Dim before = Column("liegid")
            Dim f = OpenAssignment(form, "100001")
            f.cmbRechtsregisterdef.SelectedValue = 11
            Pump()
            ' Under definition 11, at least one of these rows is ticked through its object type,
            ' which the save then refuses.
            Tick(f.dgZuw, 0, "colCHK")
            Tick(f.dgZuw, 1, "colCHK")
            ' Press cannot be used here, because the save opens a message box that must be
            ' answered. Focus and pump are therefore done by hand, so the grid commits its edit
            ' before the click, as Press would.
            f.cmdSave.Focus()
            Pump()
            ' No answer is given, so the message box is closed with OK, and its text is returned
            ' for the check below.
            Dim shown = Answering(Sub() f.cmdSave.PerformClick())
            Assert.Equal({"Daten können nicht gespeichert werden." & vbNewLine & "Daten wurden vom Objekttyp gesetzt"}, shown.ToArray())
            Assert.Equal(before, Column("liegid"))
        Finally
            CloseAll(form)
        End Try
    End Sub
End Class
