' Stand-in for the host's TORTERIO.BLL.FMPersonVirtuelle: virtual persons (t_fms_person_virtuelle) and the
' real persons behind them.
Imports System.Data.Common
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    Public Class FMPersonVirtuelle
        ''' <summary>Assigns the person zuwpnr to the virtual person refpnr.</summary>
        Public Shared Sub InsertVirtuellePerson(ByVal ds As TORTERIODataSource, ByVal refpnr As String, ByVal zuwpnr As Object, ByVal uid As Integer)
            ds.ExcecuteNonQuery("insert into t_fms_person_virtuelle (refpnr, zuwpnr, cruid, crdat) values (@refpnr, @zuwpnr, @uid, localtimestamp)",
                                {ds.GetNewParameter("@refpnr", refpnr), ds.GetNewParameter("@zuwpnr", Convert.ToString(zuwpnr)), ds.GetNewParameter("@uid", uid)})
        End Sub

        ''' <summary>
        ''' Adds to realePersonen the real persons behind pnr: a number with assignments in
        ''' t_fms_person_virtuelle stands for its assigned persons (followed through further virtual persons
        ''' when rekursiv), a number without assignments is a real person. Only persons with the given aktiv
        ''' flag are taken.
        ''' </summary>
        Public Shared Sub GetZuweisungRealePersonen(ByVal ds As TORTERIODataSource, ByVal pnr As String, ByVal rekursiv As Boolean,
                                                    ByVal aktiv As Integer, ByVal realePersonen As HashSet(Of String))
            Dim seen As New HashSet(Of String)
            Collect(ds, pnr.Trim(), rekursiv, aktiv, realePersonen, seen, True)
        End Sub

        Private Shared Sub Collect(ByVal ds As TORTERIODataSource, ByVal pnr As String, ByVal rekursiv As Boolean, ByVal aktiv As Integer,
                                   ByVal result As HashSet(Of String), ByVal seen As HashSet(Of String), ByVal first As Boolean)
            If pnr = "" OrElse Not seen.Add(pnr) Then Return
            Dim zuw As DataTable = ds.RunQuery("select zuwpnr from t_fms_person_virtuelle where refpnr = @pnr", {ds.GetNewParameter("@pnr", pnr)})
            If zuw.Rows.Count = 0 Then
                Dim p As DataRow = ds.GetFirstRow("select pnr from t_fms_person where pnr = @pnr and coalesce(aktiv, 1) = @aktiv",
                                                  {ds.GetNewParameter("@pnr", pnr), ds.GetNewParameter("@aktiv", aktiv)})
                If p IsNot Nothing Then result.Add(pnr)
                Return
            End If
            If Not first AndAlso Not rekursiv Then Return
            For Each r As DataRow In zuw.Rows
                Collect(ds, r("zuwpnr").ToString().Trim(), rekursiv, aktiv, result, seen, False)
            Next
        End Sub
    End Class
End Namespace
