''' <summary>
''' Holds a search type and a list of search criteria.
''' </summary>
Public Class searchService
    Public Enum Searchtypes
        ST_Factory
        ST_User
        ST_Document
    End Enum

    Private m_Criterias As List(Of SearchCriteria)
    Private m_SearchType As Searchtypes

End Class
