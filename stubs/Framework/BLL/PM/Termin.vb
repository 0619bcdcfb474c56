' Stand-in for the host's process-manager parameter TORTERIO.BLL.PM.Parameters.Termin: one reminder
' (reminder and due date as 'yyyyMMddHHmmss' text), stored as XML in t_pm_evroot.params.
Imports System.Globalization
Imports System.Xml.Linq

Namespace TORTERIO.BLL.PM.Parameters
    Public Class Termin
        Public Property ID As String = ""
        Public Property Name As String = ""
        Public Property Bereich As String = ""
        Public Property SubBereich As String = ""
        Public Property ZuID As Integer
        Public Property ZUIDText As String = ""
        Public Property ErinnerungsDT As String = ""
        Public Property ErledigungsDT As String = ""
        Public Property Beschreibung As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal id As String, ByVal name As String, ByVal bereich As String, ByVal subBereich As String, ByVal zuID As Object,
                       ByVal zuIDText As String, ByVal erinnerungsDT As String)
            Me.ID = id
            Me.Name = name
            Me.Bereich = bereich
            Me.SubBereich = subBereich
            Me.ZuID = CInt(zuID)
            Me.ZUIDText = zuIDText
            Me.ErinnerungsDT = erinnerungsDT
        End Sub

        ''' <summary>A date text ('yyyyMMddHHmmss', 'yyyyMMdd' or a date in the current culture) as a date; Nothing when empty.</summary>
        Public Shared Function ToDate(ByVal value As String) As Date?
            value = Convert.ToString(value).Trim()
            If value = "" Then Return Nothing
            Dim d As Date
            If Date.TryParseExact(value, {"yyyyMMddHHmmss", "yyyyMMdd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
            If Date.TryParse(value, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then Return d
            Return Nothing
        End Function

        ''' <summary>The XML kept in t_pm_evroot.params: &lt;Termin&gt;&lt;ZUIDText&gt;…&lt;/ZUIDText&gt;…&lt;/Termin&gt;.</summary>
        Public Function ToXml() As String
            Return New XElement("Termin",
                                New XElement("ID", ID), New XElement("Name", Name), New XElement("Bereich", Bereich),
                                New XElement("SubBereich", SubBereich), New XElement("ZuID", ZuID), New XElement("ZUIDText", ZUIDText),
                                New XElement("ErinnerungsDT", ErinnerungsDT), New XElement("ErledigungsDT", ErledigungsDT),
                                New XElement("Beschreibung", Beschreibung)).ToString(SaveOptions.DisableFormatting)
        End Function
    End Class
End Namespace
