''' <summary>The plug-in loads in the host stand-in and shows its site list.</summary>
<Collection("UI")>
Public Class MainListTests
    Private Shared Function Ids(ByVal uwm As GarlaRen.UwmMain) As List(Of String)
        Return uwm.dgInv.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(uwm.colInventarnr.Name).Value)).ToList()
    End Function

    <Fact>
    Public Sub HostLoadsPluginAndShowsSites()
        Dim form = StartHost()
        Try
            Dim uwm = Plugin(form)
            Assert.Equal("Umweltmanagement", form.Tabs.TabPages(0).Text)
            Dim shown = Ids(uwm)
            ' Sites and objects with catalogs or registers; the abandoned site is never listed.
            Assert.Contains("100001", shown)
            Assert.Contains("100002", shown)
            Assert.Contains("100001-001", shown)
            Assert.DoesNotContain("100004", shown)
            uwm.chkAnzeige.Checked = Not uwm.chkAnzeige.Checked
            Pump()
            Dim other = Ids(uwm)
            Assert.NotEqual(shown.Count, other.Count)
            Assert.Contains("100003", If(other.Count > shown.Count, other, shown))
        Finally
            form.Close()
        End Try
    End Sub
End Class
