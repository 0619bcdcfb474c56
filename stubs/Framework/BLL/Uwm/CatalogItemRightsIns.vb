' Stand-in for the host's business object TORTERIO.BLL.Uwm.CatalogItemRightsIns (placeholder, being written).
Namespace TORTERIO.BLL.Uwm
    Public Class CatalogItemRightsIns
    End Class
End Namespace
