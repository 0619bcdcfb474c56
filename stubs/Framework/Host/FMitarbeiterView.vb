' Stand-in for the host's staff view class TORTERIO.XMLStructure.FMitarbeiterView (host code, not part of this plug-in).
' Its checklists are kept by the host; this schema has none, so there is no initial status to bring up to date.
Imports TORTERIO.XMLStructure

Namespace TORTERIO.XMLStructure
    Public Class FMitarbeiterView
        Public Shared Sub updateChecklistInitialStatus(ByVal ds As TORTERIODataSource)
        End Sub
    End Class
End Namespace
