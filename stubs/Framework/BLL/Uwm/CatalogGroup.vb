' Stand-in for the host's business object TORTERIO.BLL.Uwm.CatalogGroup (placeholder, being written).
Namespace TORTERIO.BLL.Uwm
    Public Class CatalogGroup
    End Class
End Namespace
