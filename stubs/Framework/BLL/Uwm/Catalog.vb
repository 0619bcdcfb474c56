' Stand-in for the host's business object TORTERIO.BLL.Uwm.Catalog (placeholder, being written).
Namespace TORTERIO.BLL.Uwm
    Public Class Catalog
    End Class
End Namespace
