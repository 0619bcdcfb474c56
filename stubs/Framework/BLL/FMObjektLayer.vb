' Stand-in for the host's object layer TORTERIO.BLL.FMObjektLayer on t_objekt.
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    Public Class FMObjektLayer
        ''' <summary>Name of the object "site-obj" (with its address when mitAdresse); "" when unknown.</summary>
        Public Shared Function GetObjektDaten(ByVal ds As TORTERIODataSource, ByVal rkvid As String, ByVal mitAdresse As Boolean) As String
            Dim parts() As String = Convert.ToString(rkvid).Split("-"c)
            If parts.Length < 2 Then Return ""
            Dim r As DataRow = ds.GetFirstRow("select * from t_objekt where liegid = @liegid and objid = @objid",
                                              {ds.GetNewParameter("@liegid", parts(0).Trim()), ds.GetNewParameter("@objid", parts(1).Trim())})
            If r Is Nothing Then Return ""
            Dim text As String = r("bez").ToString()
            If mitAdresse Then
                Dim adresse As String = Trim(r("strasse").ToString() & " " & r("hausnr").ToString())
                If adresse <> "" Then text &= ", " & adresse
            End If
            Return text
        End Function
    End Class
End Namespace
