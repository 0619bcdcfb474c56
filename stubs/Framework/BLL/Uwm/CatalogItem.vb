' Stand-in for the host's business object TORTERIO.BLL.Uwm.CatalogItem: one measure of a catalogue
' (t_umw_items, berid 4). CatalogGrid makes one column of each public property, in declaration order, so the
' properties follow its header (Nr, Kriterium, ... , Quittiert Verantwortung, Quittieren); the keys are fields
' so that they get no column. Dates are kept in the table as yyyyMMdd text.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace TORTERIO.BLL.Uwm
    Public Class CatalogItem
        Implements INotifyPropertyChanged

        ''' <summary>t_umw_items.autoid (0 for an item not yet stored).</summary>
        Public ReadOnly Id As Integer
        ''' <summary>t_umw_items.autoid, the key of the acknowledgements (t_umw_items_quittiert.itemautoid).</summary>
        Public ReadOnly DbId As Integer
        ''' <summary>t_umw_items.catalogid</summary>
        Public ReadOnly CatalogId As Integer
        ''' <summary>t_umw_items.catalogoid: the group (t_umw_gruppen.autoid).</summary>
        Public ReadOnly CatalogGroupId As Integer

        Private m_Kriterium As String
        Private m_Massnahmen As String
        Private m_MassnahmenJahr As String
        Private m_Massnahmenfrei As String
        Private m_Messkriterium As String
        Private m_Verantwortungsbemerkung As String
        Private m_Verantwortung As String
        Private m_Terminbemerkung As String
        Private m_Termin As Date?
        Private m_Erinnerung As Date?
        Private m_Vorkommnisse As String
        Private m_Durchgefuehrt As Date?
        Private m_Quittieren As Integer

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>A new item; the texts in header order, the dates as yyyyMMdd ("" = none).</summary>
        Public Sub New(ByVal nr As Integer, ByVal kriterium As String, ByVal massnahmen As String, ByVal massnahmenJahr As String,
                       ByVal massnahmenfrei As String, ByVal messkriterium As String, ByVal verantwortungsbemerkung As String,
                       ByVal verantwortung As String, ByVal terminbemerkung As String, ByVal termin As String,
                       ByVal erinnerung As String, ByVal vorkommnisse As String, ByVal durchgefuehrt As String)
            Me.Nr = nr
            m_Kriterium = kriterium
            m_Massnahmen = massnahmen
            m_MassnahmenJahr = massnahmenJahr
            m_Massnahmenfrei = massnahmenfrei
            m_Messkriterium = messkriterium
            m_Verantwortungsbemerkung = verantwortungsbemerkung
            m_Verantwortung = verantwortung
            m_Terminbemerkung = terminbemerkung
            m_Termin = ParseDate(termin)
            m_Erinnerung = ParseDate(erinnerung)
            m_Vorkommnisse = vorkommnisse
            m_Durchgefuehrt = ParseDate(durchgefuehrt)
        End Sub

        ''' <summary>An item read from t_umw_items (FMUmweltLayer.SelectItems); the row may carry "quittiertvon".</summary>
        Friend Sub New(ByVal row As DataRow)
            Me.New(CInt(Val(Text(row, "nr"))), Text(row, "kriterium"), Text(row, "massnahmen"), Text(row, "massnahmenjahr"),
                   Text(row, "massnahmenfrei"), Text(row, "messkriterium"), Text(row, "verantwortungsbemerkung"),
                   Text(row, "verantwortung"), Text(row, "terminbemerkung"), Text(row, "termin"), Text(row, "erinnerung"),
                   Text(row, "vorkommnisse"), Text(row, "durchgefuehrt"))
            Id = CInt(row("autoid"))
            DbId = Id
            CatalogId = CInt(row("catalogid"))
            CatalogGroupId = CInt(row("catalogoid"))
            m_Quittieren = If(IsDBNull(row("quittiert")), 0, CInt(row("quittiert")))
            If row.Table.Columns.Contains("quittiertvon") Then QuittiertVerantwortung = Text(row, "quittiertvon")
        End Sub

        Public ReadOnly Property Nr As Integer

        Public Property Kriterium As String
            Get
                Return m_Kriterium
            End Get
            Set(ByVal value As String)
                SetValue(m_Kriterium, value)
            End Set
        End Property

        Public Property Massnahmen As String
            Get
                Return m_Massnahmen
            End Get
            Set(ByVal value As String)
                SetValue(m_Massnahmen, value)
            End Set
        End Property

        ''' <summary>"für Jahr"</summary>
        Public Property MassnahmenJahr As String
            Get
                Return m_MassnahmenJahr
            End Get
            Set(ByVal value As String)
                SetValue(m_MassnahmenJahr, value)
            End Set
        End Property

        ''' <summary>"Maßnahme freigegeben": PNR list, ';'-separated.</summary>
        Public Property Massnahmenfrei As String
            Get
                Return m_Massnahmenfrei
            End Get
            Set(ByVal value As String)
                SetValue(m_Massnahmenfrei, value)
            End Set
        End Property

        Public Property Messkriterium As String
            Get
                Return m_Messkriterium
            End Get
            Set(ByVal value As String)
                SetValue(m_Messkriterium, value)
            End Set
        End Property

        Public Property Verantwortungsbemerkung As String
            Get
                Return m_Verantwortungsbemerkung
            End Get
            Set(ByVal value As String)
                SetValue(m_Verantwortungsbemerkung, value)
            End Set
        End Property

        ''' <summary>PNR list, ';'-separated with a trailing ';'.</summary>
        Public Property Verantwortung As String
            Get
                Return m_Verantwortung
            End Get
            Set(ByVal value As String)
                SetValue(m_Verantwortung, value)
            End Set
        End Property

        Public Property Terminbemerkung As String
            Get
                Return m_Terminbemerkung
            End Get
            Set(ByVal value As String)
                SetValue(m_Terminbemerkung, value)
            End Set
        End Property

        Public Property Termin As Date?
            Get
                Return m_Termin
            End Get
            Set(ByVal value As Date?)
                SetDate(m_Termin, value)
            End Set
        End Property

        Public Property Erinnerung As Date?
            Get
                Return m_Erinnerung
            End Get
            Set(ByVal value As Date?)
                SetDate(m_Erinnerung, value)
            End Set
        End Property

        Public Property Vorkommnisse As String
            Get
                Return m_Vorkommnisse
            End Get
            Set(ByVal value As String)
                SetValue(m_Vorkommnisse, value)
            End Set
        End Property

        Public Property Durchgefuehrt As Date?
            Get
                Return m_Durchgefuehrt
            End Get
            Set(ByVal value As Date?)
                SetDate(m_Durchgefuehrt, value)
            End Set
        End Property

        ''' <summary>The PNRs that have acknowledged the item, ';'-separated (the grid shows them from its own query).</summary>
        Public ReadOnly Property QuittiertVerantwortung As String = ""

        ''' <summary>t_umw_items.quittiert: 1 once every responsible person has acknowledged (set by FQuittiert).</summary>
        Public Property Quittieren As Integer
            Get
                Return m_Quittieren
            End Get
            Set(ByVal value As Integer)
                If value = m_Quittieren Then Return
                m_Quittieren = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Quittieren"))
            End Set
        End Property

        ''' <summary>The date as stored in t_umw_items: yyyyMMdd, "" for none.</summary>
        Friend Shared Function FormatDate(ByVal value As Date?) As String
            Return If(value.HasValue, value.Value.ToString("yyyyMMdd", CultureInfo.InvariantCulture), "")
        End Function

        Private Shared Function ParseDate(ByVal value As String) As Date?
            Dim d As Date
            If Date.TryParseExact(If(value, "").Trim(), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
            Return Nothing
        End Function

        Private Shared Function Text(ByVal row As DataRow, ByVal column As String) As String
            Return If(IsDBNull(row(column)), "", CStr(row(column)))
        End Function

        Private Sub SetValue(ByRef field As String, ByVal value As String, <CallerMemberName> Optional ByVal propertyName As String = Nothing)
            If String.Equals(field, value) Then Return
            field = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        Private Sub SetDate(ByRef field As Date?, ByVal value As Date?, <CallerMemberName> Optional ByVal propertyName As String = Nothing)
            If Nullable.Equals(field, value) Then Return
            field = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
