' Stand-in for the host's site layer TORTERIO.BLL.FMLiegenschaftsLayer on t_liegenschaft / t_objekt.
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    Public Class FMLiegenschaftsLayer
        ''' <summary>
        ''' Display text of a site ("site" or "site-obj"): its Wirtschaftskoerper, with the address when
        ''' mitAdresse, and with the object's name when mitObjekt and the id names an object. "" when unknown.
        ''' </summary>
        Public Shared Function GetLiegDaten(ByVal ds As TORTERIODataSource, ByVal rkvid As String, ByVal mitAdresse As Boolean, ByVal mitObjekt As Boolean) As String
            rkvid = Convert.ToString(rkvid).Trim()
            If rkvid.Length < 6 Then Return ""
            Dim dt As DataTable = GetLiegDatenByLIEGID(ds, rkvid.Substring(0, 6))
            If dt.Rows.Count = 0 Then Return ""
            Dim r As DataRow = dt.Rows(0)
            Dim text As String = r("wirtschaftskoerper").ToString()
            If mitAdresse Then
                Dim adresse As String = Trim(Trim(r("strasse").ToString() & " " & r("hausnr").ToString()) & ", " &
                                             Trim(r("plz").ToString() & " " & r("ort").ToString())).Trim(","c, " "c)
                If adresse <> "" Then text &= ", " & adresse
            End If
            If mitObjekt AndAlso rkvid.Length > 7 Then
                Dim objekt As String = FMObjektLayer.GetObjektDaten(ds, rkvid, False)
                If objekt <> "" Then text &= " - " & objekt
            End If
            Return text
        End Function

        Public Shared Function GetLiegDatenByLIEGID(ByVal ds As TORTERIODataSource, ByVal liegid As String) As DataTable
            Return ds.RunQuery("select * from t_liegenschaft where liegid = @liegid", {ds.GetNewParameter("@liegid", liegid)})
        End Function

        ''' <summary>The object types of the sites, each once (column "objekttyp").</summary>
        Public Shared Function GetObjekttypenDistinct(ByVal ds As TORTERIODataSource) As DataTable
            Return ds.RunQuery("select distinct objekttyp from t_liegenschaft where coalesce(objekttyp, '') <> '' order by objekttyp")
        End Function
    End Class
End Namespace
