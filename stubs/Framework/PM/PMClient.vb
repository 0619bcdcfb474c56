' Stand-in for the host's process manager client TORTERIO.PM.Runtime.ClientInterface.PMClient: reminder
' events are rows of t_pm_evroot (statusnum below 40 = running, 200 = closed).
Imports TORTERIO.BLL.PM.Parameters
Imports TORTERIO.XMLStructure

Namespace TORTERIO.PM.Runtime.ClientInterface
    Public Class PMClient
        Public Const StatusClosed As Integer = 200

        ''' <summary>Closes the running events of (bereich, subBereich, zuID) and starts a new one from the reminder.</summary>
        Public Shared Sub CreateEventAbortExsisting(ByVal ds As TORTERIODataSource, ByVal bereich As String, ByVal subBereich As String, ByVal zuID As Object,
                                                    ByVal termin As Termin, ByVal statusNum As Integer)
            AbortEvents(ds, bereich, subBereich, CInt(zuID))
            CreateEvent(ds, bereich, subBereich, CInt(zuID), termin, statusNum, TORTERIO.RKVView.DRARALIOSecurityProvider.CurrentUser.ID)
        End Sub

        ''' <summary>Starts an event for the reminder, created by the user uid.</summary>
        Public Shared Sub CreateEvent(ByVal ds As TORTERIODataSource, ByVal bereich As String, ByVal subBereich As String, ByVal zuID As Integer,
                                      ByVal termin As Termin, ByVal statusNum As Integer, ByVal uid As Integer)
            ds.ExcecuteNonQuery("insert into t_pm_evroot (bereich, subbereich, name, beschreibung, zuid, zuidtext, erinnerung, erledigung, statusnum, params, cruid, crdat) " &
                                "values (@bereich, @subbereich, @name, @beschreibung, @zuid, @zuidtext, @erinnerung, @erledigung, @statusnum, cast(@params as xml), @uid, localtimestamp)",
                                {ds.GetNewParameter("@bereich", bereich), ds.GetNewParameter("@subbereich", subBereich),
                                 ds.GetNewParameter("@name", termin.Name), ds.GetNewParameter("@beschreibung", termin.Beschreibung),
                                 ds.GetNewParameter("@zuid", zuID), ds.GetNewParameter("@zuidtext", termin.ZUIDText),
                                 ds.GetNewParameter("@erinnerung", If(Termin.ToDate(termin.ErinnerungsDT), CObj(DBNull.Value))),
                                 ds.GetNewParameter("@erledigung", If(Termin.ToDate(termin.ErledigungsDT), CObj(DBNull.Value))),
                                 ds.GetNewParameter("@statusnum", statusNum), ds.GetNewParameter("@params", termin.ToXml()),
                                 ds.GetNewParameter("@uid", uid)})
        End Sub

        Public Shared Sub AbortEvents(ByVal ds As TORTERIODataSource, ByVal bereich As String, ByVal subBereich As String, ByVal zuID As Integer)
            ds.ExcecuteNonQuery("update t_pm_evroot set statusnum = @closed where bereich = @bereich and subbereich = @subbereich and zuid = @zuid and statusnum < 40",
                                {ds.GetNewParameter("@closed", StatusClosed), ds.GetNewParameter("@bereich", bereich),
                                 ds.GetNewParameter("@subbereich", subBereich), ds.GetNewParameter("@zuid", zuID)})
        End Sub
    End Class
End Namespace
