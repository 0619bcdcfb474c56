' Stand-in for the host's business object TORTERIO.BLL.Uwm.Rechtsregister (placeholder, being written).
Namespace TORTERIO.BLL.Uwm
    Public Class Rechtsregister
    End Class
End Namespace
