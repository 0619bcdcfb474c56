''' <summary>
''' One criterion of a search (searchService keeps a list of them).
''' </summary>
Public Class SearchCriteria
End Class
