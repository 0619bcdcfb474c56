' Stand-in for the host's business object TORTERIO.BLL.Uwm.CatalogItemRightsRef: an item of a register definition
' (t_umw_items berid 130). CatalogItemRightsIns, the item of a site's register, inherits it.
Imports System.ComponentModel

Namespace TORTERIO.BLL.Uwm
    ''' <summary>
    ''' CatalogRightsGrid builds one cell per public property, in declaration order, for both kinds of item
    ''' (reference: Nr .. Freigegeben; instance: Nr .. Erinnerung, then Bemerkung .. Schlagwort; the last property
    ''' gets no cell). The keys are therefore fields, which the grid does not list.
    ''' </summary>
    Public Class CatalogItemRightsRef
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>Definition item (t_umw_items.autoid of berid 130): the item's key in the grid.</summary>
        Public Id As Integer
        ''' <summary>Row of this object in t_umw_items (0: not stored yet).</summary>
        Public DbId As Integer
        ''' <summary>Definition (reference item) or site register (instance item).</summary>
        Public CatalogId As Integer
        Public OGroupId As Integer
        Public UGroupId As Integer
        ''' <summary>Packed ARGB colour of the number cell, 0 = none.</summary>
        Public ItemColor As Integer
        Private m_Nr As Integer
        Private m_Paragraph As String
        Private m_RelevanteVerpflichtung As String
        Private m_VerpflichtungWie As String
        Private m_Verantwortungsbemerkung As String
        Private m_Verantwortung As String
        Private m_Bearbeiter As String
        Private m_Termin As Date?
        Private m_Erinnerung As Date?
        Private m_Freigegeben As Boolean
        Private m_Liegenschaft As String
        Private m_Objekttyp As String
        Private m_Bemerkung As String
        Private m_Durchgefuehrt As Date?
        Private m_UeberpruefungAbgeschlossen As String
        Private m_Quittiert As Boolean
        Private m_QuittiertBearbeiter As String
        Private m_Schlagwort As String
        Private m_FromAnlagen As Boolean

        ''' <summary>Texts in the order of the columns; dates as yyyyMMdd or empty.</summary>
        Public Sub New(ByVal nr As Integer, ByVal paragraph As String, ByVal relevanteVerpflichtung As String, ByVal verpflichtungWie As String,
                       ByVal verantwortungsbemerkung As String, ByVal verantwortung As String, ByVal bearbeiter As String, ByVal termin As String,
                       ByVal erinnerung As String, ByVal liegenschaft As String, ByVal objekttyp As String, ByVal bemerkung As String,
                       ByVal durchgefuehrt As String, ByVal ueberpruefungAbgeschlossen As String, ByVal schlagwort As String)
            m_Nr = nr
            m_Paragraph = paragraph
            m_RelevanteVerpflichtung = relevanteVerpflichtung
            m_VerpflichtungWie = verpflichtungWie
            m_Verantwortungsbemerkung = verantwortungsbemerkung
            m_Verantwortung = verantwortung
            m_Bearbeiter = bearbeiter
            m_Termin = FromX8(termin)
            m_Erinnerung = FromX8(erinnerung)
            m_Liegenschaft = liegenschaft
            m_Objekttyp = objekttyp
            m_Bemerkung = bemerkung
            m_Durchgefuehrt = FromX8(durchgefuehrt)
            m_UeberpruefungAbgeschlossen = ueberpruefungAbgeschlossen
            m_QuittiertBearbeiter = ""
            m_Schlagwort = schlagwort
        End Sub

        Public Property Nr As Integer
            Get
                Return m_Nr
            End Get
            Set(ByVal value As Integer)
                If Not Object.Equals(value, m_Nr) Then m_Nr = value : OnPropertyChanged("Nr")
            End Set
        End Property

        Public Property Paragraph As String
            Get
                Return m_Paragraph
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_Paragraph) Then m_Paragraph = value : OnPropertyChanged("Paragraph")
            End Set
        End Property

        Public Property RelevanteVerpflichtung As String
            Get
                Return m_RelevanteVerpflichtung
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_RelevanteVerpflichtung) Then m_RelevanteVerpflichtung = value : OnPropertyChanged("RelevanteVerpflichtung")
            End Set
        End Property

        Public Property VerpflichtungWie As String
            Get
                Return m_VerpflichtungWie
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_VerpflichtungWie) Then m_VerpflichtungWie = value : OnPropertyChanged("VerpflichtungWie")
            End Set
        End Property

        Public Property Verantwortungsbemerkung As String
            Get
                Return m_Verantwortungsbemerkung
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_Verantwortungsbemerkung) Then m_Verantwortungsbemerkung = value : OnPropertyChanged("Verantwortungsbemerkung")
            End Set
        End Property

        Public Property Verantwortung As String
            Get
                Return m_Verantwortung
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_Verantwortung) Then m_Verantwortung = value : OnPropertyChanged("Verantwortung")
            End Set
        End Property

        Public Property Bearbeiter As String
            Get
                Return m_Bearbeiter
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_Bearbeiter) Then m_Bearbeiter = value : OnPropertyChanged("Bearbeiter")
            End Set
        End Property

        Public Property Termin As Date?
            Get
                Return m_Termin
            End Get
            Set(ByVal value As Date?)
                If Not Object.Equals(value, m_Termin) Then m_Termin = value : OnPropertyChanged("Termin")
            End Set
        End Property

        Public Property Erinnerung As Date?
            Get
                Return m_Erinnerung
            End Get
            Set(ByVal value As Date?)
                If Not Object.Equals(value, m_Erinnerung) Then m_Erinnerung = value : OnPropertyChanged("Erinnerung")
            End Set
        End Property

        Public Property Freigegeben As Boolean
            Get
                Return m_Freigegeben
            End Get
            Set(ByVal value As Boolean)
                If Not Object.Equals(value, m_Freigegeben) Then m_Freigegeben = value : OnPropertyChanged("Freigegeben")
            End Set
        End Property

        Public Property Liegenschaft As String
            Get
                Return m_Liegenschaft
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_Liegenschaft) Then m_Liegenschaft = value : OnPropertyChanged("Liegenschaft")
            End Set
        End Property

        Public Property Objekttyp As String
            Get
                Return m_Objekttyp
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_Objekttyp) Then m_Objekttyp = value : OnPropertyChanged("Objekttyp")
            End Set
        End Property

        Public Property Bemerkung As String
            Get
                Return m_Bemerkung
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_Bemerkung) Then m_Bemerkung = value : OnPropertyChanged("Bemerkung")
            End Set
        End Property

        Public Property Durchgefuehrt As Date?
            Get
                Return m_Durchgefuehrt
            End Get
            Set(ByVal value As Date?)
                If Not Object.Equals(value, m_Durchgefuehrt) Then m_Durchgefuehrt = value : OnPropertyChanged("Durchgefuehrt")
            End Set
        End Property

        Public Property UeberpruefungAbgeschlossen As String
            Get
                Return m_UeberpruefungAbgeschlossen
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_UeberpruefungAbgeschlossen) Then m_UeberpruefungAbgeschlossen = value : OnPropertyChanged("UeberpruefungAbgeschlossen")
            End Set
        End Property

        Public Property Quittiert As Boolean
            Get
                Return m_Quittiert
            End Get
            Set(ByVal value As Boolean)
                If Not Object.Equals(value, m_Quittiert) Then m_Quittiert = value : OnPropertyChanged("Quittiert")
            End Set
        End Property

        Public Property QuittiertBearbeiter As String
            Get
                Return m_QuittiertBearbeiter
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_QuittiertBearbeiter) Then m_QuittiertBearbeiter = value : OnPropertyChanged("QuittiertBearbeiter")
            End Set
        End Property

        Public Property Schlagwort As String
            Get
                Return m_Schlagwort
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(value, m_Schlagwort) Then m_Schlagwort = value : OnPropertyChanged("Schlagwort")
            End Set
        End Property

        Public Property FromAnlagen As Boolean
            Get
                Return m_FromAnlagen
            End Get
            Set(ByVal value As Boolean)
                If Not Object.Equals(value, m_FromAnlagen) Then m_FromAnlagen = value : OnPropertyChanged("FromAnlagen")
            End Set
        End Property

        Private Sub OnPropertyChanged(ByVal name As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        End Sub

        ''' <summary>"yyyyMMdd" (the stored form) to a date; empty or invalid text gives Nothing.</summary>
        Friend Shared Function FromX8(ByVal x8 As String) As Date?
            Dim d As Date
            If x8 IsNot Nothing AndAlso Date.TryParseExact(x8.Trim(), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
            Return Nothing
        End Function
    End Class
End Namespace
