Imports TORTERIO.RKVView
Imports TORTERIO.Search

''' <summary>The plug-in's search provider, as UwmMain registers it with the host's search.</summary>
<Collection("UI")>
Public Class SearchTests
    ''' <summary>
    ''' Ids runs the shared provider with at most one filter and returns the item ids of the hits in
    ''' ascending order, so the result can be compared with a fixed array whatever order the
    ''' provider returns them in. With name Nothing, no parameter is set and the search covers every
    ''' item the user may read.
    ''' </summary>
    Private Shared Function Ids(ByVal form As Host.HostForm, ByVal name As String, ByVal value As Object) As List(Of Integer)
        ' UwmMain registers its provider once per process, with the first host's manager.
        Dim provider As SearchProviderBase = GarlaRen.UmweltSearchProvider.Instance
        Assert.NotNull(provider)
        Dim parameters As List(Of ISearchParameter) = provider.Parameters.ToList()
        ' Every value is cleared first, so only the parameter set on the next line narrows the
        ' search.
        parameters.ForEach(Sub(p) p.Value = Nothing)
        ' Single throws if no parameter, or more than one, has that name, so a misspelt name stops
        ' the test instead of running an unfiltered search.
        If name IsNot Nothing Then parameters.Single(Function(p) p.Name = name).Value = value
        Dim result As ISearchResultList = provider.Search(parameters)
        Return result.Entries.Select(Function(e) CInt(e.GetValue(provider.ItemIDColumn))).OrderBy(Function(i) i).ToList()
    End Function

    <Fact>
    Public Sub SearchByPersonReturnsTheirRegisterItems()
        Dim form = StartHost()
        Try
            Assert.Equal({201}, Ids(form, "Bearbeiter", "1000004").ToArray())
            Assert.Equal({200, 201, 204}, Ids(form, "Verantwortung", "$PNR$").ToArray())
            Assert.Empty(Ids(form, "Bearbeiter", "4711"))
            ' A group name is found whatever its case, as SQL Server compares texts.
            Assert.Equal({204}, Ids(form, "Obergruppe", "Wasserrecht").ToArray())
            Assert.Equal({204}, Ids(form, "Obergruppe", "wasserrecht").ToArray())
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SiteTheUserMayNotReadIsLeftOut()
        Dim form = StartHost()
        Try
            ' Both policies are set before the search runs. The assertions expect items 200 and
            ' 204 to drop out of the unfiltered result, while 203 stays.
            DRARALIOSecurityProvider.Policies("Umweltmanagement") = New DRARALIOSecurityPolicy(200, True, False)
            DRARALIOSecurityProvider.Policies("Umweltmanagement.100001") = New DRARALIOSecurityPolicy(200, False, False)
            Dim found = Ids(form, Nothing, Nothing)
            Assert.Contains(203, found)
            Assert.DoesNotContain(200, found)
            Assert.DoesNotContain(204, found)
        Finally
            ' Policies is shared state that is reached through the type. Clearing it here keeps
            ' these policies out of the other tests in the collection.
            DRARALIOSecurityProvider.Policies.Clear()
            form.Close()
        End Try
    End Sub
End Class
