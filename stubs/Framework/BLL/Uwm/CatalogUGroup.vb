' Stand-in for the host's business object TORTERIO.BLL.Uwm.CatalogUGroup (placeholder, being written).
Namespace TORTERIO.BLL.Uwm
    Public Class CatalogUGroup
    End Class
End Namespace
