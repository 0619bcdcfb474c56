' Stand-in for the host's enumeration TORTERIO.CL.CatalogField: the fields whose distinct values
' FMUmweltLayer.SelectDistinctField lists for a combo box. Its value is the kind of item (t_umw_items.berid)
' the field belongs to, the same argument the register passes as 230.
Namespace TORTERIO.CL
    Public Enum CatalogField
        ''' <summary>Kriterium of the catalogue items (berid 4).</summary>
        Kriterium = 4
    End Enum
End Namespace
