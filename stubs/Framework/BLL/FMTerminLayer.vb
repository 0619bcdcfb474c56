' Stand-in for the host's reminder layer TORTERIO.BLL.FMTerminLayer: starts, closes and dates the reminder
' events (t_pm_evroot) of an item through the process manager client.
Imports TORTERIO.BLL.PM.Parameters
Imports TORTERIO.PM.Runtime.ClientInterface
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    Public Class FMTerminLayer
        ''' <summary>Repetition unit of a reminder.</summary>
        Public Enum IntervalEH
            none
        End Enum

        ''' <summary>
        ''' A reminder with a reminder or due date replaces the running event of its item; one without dates
        ''' closes it.
        ''' </summary>
        Public Shared Sub HandleTerminEvent(ByVal ds As TORTERIODataSource, ByVal termin As Termin, ByVal uid As Integer)
            If Termin.ToDate(termin.ErinnerungsDT).HasValue OrElse Termin.ToDate(termin.ErledigungsDT).HasValue Then
                PMClient.AbortEvents(ds, termin.Bereich, termin.SubBereich, termin.ZuID)
                PMClient.CreateEvent(ds, termin.Bereich, termin.SubBereich, termin.ZuID, termin, 0, uid)
            Else
                PMClient.AbortEvents(ds, termin.Bereich, termin.SubBereich, termin.ZuID)
            End If
        End Sub

        ''' <summary>
        ''' Stores the dates, text and description on the running event of (bereich, subBereich, zuID); a date
        ''' given as Nothing keeps the event's date. Without a running event, one is started when a date is
        ''' given. Only reminders without repetition (intervall -1, IntervalEH.none) are kept.
        ''' </summary>
        Public Shared Sub SaveDates(ByVal ds As TORTERIODataSource, ByVal bereich As String, ByVal subBereich As String, ByVal zuID As Integer,
                                    ByVal zuIDText As String, ByVal erinnerungDT As Date?, ByVal wiederholungBisDT As Date?, ByVal erledigungDT As Date?,
                                    ByVal intervall As Integer, ByVal intervallEH As IntervalEH, ByVal name As String, ByVal beschreibung As Object)
            Dim n As Integer = ds.ExcecuteNonQuery("update t_pm_evroot set zuidtext = @zuidtext, erinnerung = coalesce(@erinnerung, erinnerung), " &
                                                   "erledigung = coalesce(@erledigung, erledigung), beschreibung = @beschreibung " &
                                                   "where bereich = @bereich and subbereich = @subbereich and zuid = @zuid and statusnum < 40",
                                                   {ds.GetNewParameter("@zuidtext", zuIDText), DateParameter(ds, "@erinnerung", erinnerungDT),
                                                    DateParameter(ds, "@erledigung", erledigungDT), ds.GetNewParameter("@beschreibung", Convert.ToString(beschreibung)),
                                                    ds.GetNewParameter("@bereich", bereich), ds.GetNewParameter("@subbereich", subBereich),
                                                    ds.GetNewParameter("@zuid", zuID)})
            If n = 0 AndAlso (erinnerungDT.HasValue OrElse erledigungDT.HasValue) Then
                Dim t As New Termin(String.Empty, name, bereich, subBereich, zuID, zuIDText, If(erinnerungDT.HasValue, erinnerungDT.Value.ToString("yyyyMMddHHmmss"), ""))
                If erledigungDT.HasValue Then t.ErledigungsDT = erledigungDT.Value.ToString("yyyyMMddHHmmss")
                t.Beschreibung = Convert.ToString(beschreibung)
                PMClient.CreateEventAbortExsisting(ds, bereich, subBereich, zuID, t, 0)
            End If
        End Sub

        Private Shared Function DateParameter(ByVal ds As TORTERIODataSource, ByVal name As String, ByVal value As Date?) As Common.DbParameter
            Dim p As Npgsql.NpgsqlParameter = CType(ds.GetNewParameter(name, If(value.HasValue, CObj(value.Value), DBNull.Value)), Npgsql.NpgsqlParameter)
            p.NpgsqlDbType = NpgsqlTypes.NpgsqlDbType.Timestamp
            Return p
        End Function
    End Class
End Namespace
