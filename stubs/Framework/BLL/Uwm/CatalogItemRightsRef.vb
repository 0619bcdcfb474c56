' Stand-in for the host's business object TORTERIO.BLL.Uwm.CatalogItemRightsRef (placeholder, being written).
Namespace TORTERIO.BLL.Uwm
    Public Class CatalogItemRightsRef
    End Class
End Namespace
