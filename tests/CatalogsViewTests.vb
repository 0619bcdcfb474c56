''' <summary>A site's catalogs and registers, and the register definitions (ucCatalogs).</summary>
<Collection("UI")>
Public Class CatalogsViewTests
    ''' <summary>
    ''' Single throws unless exactly one catalogs view is docked in panMain, so each caller also
    ''' checks that the view opened only once.
    ''' </summary>
    Private Shared Function OpenedView(ByVal uwm As GarlaRen.UwmMain) As GarlaRen.ucCatalogs
        Return uwm.panMain.Controls.OfType(Of GarlaRen.ucCatalogs)().Single()
    End Function

    ''' <summary>
    ''' Reads every grid row's name cell as text, keeping the grid's row order.
    ''' </summary>
    Private Shared Function Names(ByVal view As GarlaRen.ucCatalogs) As List(Of String)
        Return view.dgRegister.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(view.colName.Name).Value)).ToList()
    End Function

    <Fact>
    Public Sub SiteLinkShowsTheSitesCatalogsAndRegistersAndClosingReturnsToTheList()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            ' Clicks the register-link cell in the row whose inventory-number column holds 100001.
            ClickCell(uwm.dgInv, RowIndex(uwm.dgInv, uwm.colInventarnr.Name, "100001"), uwm.colRefRegister.Name)
            Dim view = OpenedView(uwm)
            Assert.False(uwm.panList.Visible)
            Dim shown = Names(view)
            Assert.Contains("Abfallwirtschaft", shown)
            Assert.Contains("Rechtsregister Abfall - 2024", shown)
            ' The negative check shows the grid holds only some entries, not every catalog.
            Assert.DoesNotContain("Energie", shown)
            view.CloseControl()
            ' The checks below run only after Pump, once the close has been processed.
            Pump()
            Assert.True(uwm.panList.Visible)
            Assert.Empty(uwm.panMain.Controls.OfType(Of GarlaRen.ucCatalogs)())
        Finally
            ' Closes the host form even when an assertion throws.
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DefinitionButtonListsTheRegisterDefinitions()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            uwm.cmdRechtsregister.PerformClick()
            Pump()
            Dim shown = Names(OpenedView(uwm))
            ' Sorting first makes grid order irrelevant, while the exact array match fails on any
            ' extra or missing definition.
            Assert.Equal({"Rechtsregister Abfall", "Rechtsregister Wasser"}, shown.OrderBy(Function(s) s).ToArray())
        Finally
            form.Close()
        End Try
    End Sub
End Class
