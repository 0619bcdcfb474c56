' Stand-in for the host's substance data sheet view class TORTERIO.XMLStructure.FStoffdatenblattView (host code, not part of this plug-in).
' Its checklists are kept by the host; this schema has none, so there is no initial status to bring up to date.
Imports TORTERIO.XMLStructure

Namespace TORTERIO.XMLStructure
    Public Class FStoffdatenblattView
        Public Shared Sub updateChecklistInitialStatus(ByVal ds As TORTERIODataSource)
        End Sub
    End Class
End Namespace
