' Stand-in for the host's person type enum TORTERIO.BLL.PersonenTyp (t_fms_person.perstype).
Namespace TORTERIO.BLL
    ''' <summary>Person types (t_fms_person.perstype).</summary>
    Public Enum PersonenTyp
        FUNKTIONSNUMMER = 11000
        GEMEINDE_RECHT_ORGANISATION = 11500
    End Enum
End Namespace
