' Stand-in for the host's global search (TORTERIO.Search): placeholder, being written.
Namespace TORTERIO.Search
    Public Interface ISearchParameter
    End Interface
    Public Interface ISearchResultList
    End Interface
    Public Class SearchResult
        Implements ISearchResultList
    End Class
    Public Class SearchProviderBase
        Protected m_Id As Guid = Guid.NewGuid()
        Public ReadOnly Property Id As Guid
            Get
                Return m_Id
            End Get
        End Property
        Public Overridable Function Search(ByVal parameters As List(Of ISearchParameter)) As ISearchResultList
            Return Nothing
        End Function
    End Class
End Namespace
