''' <summary>Issue 2: the plug-in loads in the host stand-in and shows its site list.</summary>
<Collection("UI")>
Public Class MainListTests
    <Fact>
    Public Sub HostLoadsPluginAndShowsSites()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            Dim grid = uwm.dgInv
            Assert.True(grid.Rows.Count > 0)
            Dim ids = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(uwm.colInventarnr.Name).Value)).ToList()
            Dim sites = Query("select liegid from t_liegenschaft where aufgelassen is null")
            For Each row As DataRow In sites.Rows
                Assert.Contains(CStr(row("liegid")), ids)
            Next
            Assert.Equal("Umweltmanagement", form.Tabs.TabPages(0).Text)
        Finally
            form.Close()
        End Try
    End Sub
End Class
