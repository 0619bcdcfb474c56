' Stand-in for the host's person layer TORTERIO.BLL.FMPerson on t_fms_person: names of personnel numbers,
' the next free number, creating and finding persons.
Imports System.Data.Common
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    Public Class FMPerson
        ''' <summary>First number of the range of real and of virtual persons.</summary>
        Private Const RealBase As Long = 1000000
        Private Const VirtualBase As Long = 9000000

        ''' <summary>
        ''' Turns a list such as "1000001;1000002;" into the persons' display names joined by the separator.
        ''' A number without a person is shown as itself.
        ''' </summary>
        Public Shared Function PNRs2Names(ByVal ds As TORTERIODataSource, ByVal pnrs As String, ByVal separator As String) As String
            Dim names As New List(Of String)
            For Each pnr As String In Convert.ToString(pnrs).Split({separator}, StringSplitOptions.RemoveEmptyEntries)
                pnr = pnr.Trim()
                If pnr = "" Then Continue For
                Dim v As Object = ds.GetValue("select coalesce(nullif(ident, ''), trim(coalesce(fnam, '') || ' ' || coalesce(vnam, ''))) from t_fms_person where pnr = @pnr",
                                              {ds.GetNewParameter("@pnr", pnr)})
                names.Add(If(v Is Nothing OrElse v Is DBNull.Value, pnr, CStr(v)))
            Next
            Return String.Join(separator & " ", names)
        End Function

        ''' <summary>
        ''' The next free personnel number: virtual persons (category and site persons) are numbered from
        ''' 9000001, real persons from 1000001. The person type does not change the range.
        ''' </summary>
        Public Shared Function GetNextPNR(ByVal ds As TORTERIODataSource, ByVal virtuell As Boolean, ByVal perstype As Integer) As String
            Dim base As Long = If(virtuell, VirtualBase, RealBase)
            Dim v As Object = ds.GetValue("select max(pnr::bigint) from t_fms_person where pnr ~ '^[0-9]{1,18}$' and pnr::bigint > @lo and pnr::bigint < @hi",
                                          {ds.GetNewParameter("@lo", base), ds.GetNewParameter("@hi", base + 999999)})
            Dim last As Long = If(v Is Nothing OrElse v Is DBNull.Value, base, CLng(v))
            Return (last + 1).ToString()
        End Function

        Public Shared Sub InsertPerson(ByVal ds As TORTERIODataSource, ByVal pnr As String, ByVal vnam As String, ByVal fnam As String,
                                       ByVal aktiv As Integer, ByVal virtuell As Boolean, ByVal perstype As Integer)
            ds.ExcecuteNonQuery("insert into t_fms_person (pnr, ident, vnam, fnam, perstype, aktiv, cruid, crdat) values (@pnr, @ident, @vnam, @fnam, @perstype, @aktiv, @uid, localtimestamp)",
                                {ds.GetNewParameter("@pnr", pnr), ds.GetNewParameter("@ident", Trim(vnam & " " & fnam)),
                                 ds.GetNewParameter("@vnam", vnam), ds.GetNewParameter("@fnam", fnam), ds.GetNewParameter("@perstype", perstype),
                                 ds.GetNewParameter("@aktiv", aktiv), ds.GetNewParameter("@uid", TORTERIO.RKVView.DRARALIOSecurityProvider.CurrentUser.ID)})
        End Sub

        Public Shared Function FMSPersonExists(ByVal ds As TORTERIODataSource, ByVal fnam As String, ByVal vnam As String, ByVal perstype As Integer) As Boolean
            Dim dt As DataTable = ds.RunQuery("select pnr from t_fms_person where fnam = @fnam and vnam = @vnam and perstype = @perstype",
                                              {ds.GetNewParameter("@fnam", fnam), ds.GetNewParameter("@vnam", vnam), ds.GetNewParameter("@perstype", perstype)})
            Return dt.Rows.Count > 0
        End Function
    End Class

End Namespace
