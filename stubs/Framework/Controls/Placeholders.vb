' placeholder, being written
Namespace TORTERIO.XMLStructure
    Public Class TORTERIOColumn
    End Class
End Namespace
Namespace TORTERIO
    Public Class DataGridFilterBox
        Inherits Control
    End Class
End Namespace
