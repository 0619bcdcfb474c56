' Stand-in for the host's business object TORTERIO.BLL.Uwm.CatalogItemRightsIns: an item of a site's register
' (t_umw_items berid 230) with the definition item it belongs to. It adds only keys (fields), so the grid lists the
' properties in the order declared by CatalogItemRightsRef.
Namespace TORTERIO.BLL.Uwm
    Public Class CatalogItemRightsIns
        Inherits CatalogItemRightsRef

        ''' <summary>The definition item (berid 130), equal to Id.</summary>
        Public ItemIdRef As Integer
        ''' <summary>The register definition (berid 100); CatalogId is the site's register (berid 200).</summary>
        Public CatalogIdRef As Integer

        Public Sub New()
            MyBase.New(0, "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        End Sub
    End Class
End Namespace
