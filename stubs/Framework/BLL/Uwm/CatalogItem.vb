' Stand-in for the host's business object TORTERIO.BLL.Uwm.CatalogItem (placeholder, being written).
Namespace TORTERIO.BLL.Uwm
    Public Class CatalogItem
    End Class
End Namespace
