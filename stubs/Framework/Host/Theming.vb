' Stand-in for the host's theme (TORTERIO.TORTERIO_Theming.Theming.CurrentTheme): the colours the forms use.
Namespace TORTERIO.TORTERIO_Theming
    Public Class Theming
        Public Shared Property CurrentTheme As New Theming()

        ''' <summary>Background of the forms' header and button panels.</summary>
        Public Property AccentColor As Color = Color.FromArgb(255, 214, 226, 240)
        ''' <summary>Marks groups that need attention.</summary>
        Public Property IndicatorColorOrange As Color = Color.FromArgb(255, 255, 165, 0)
    End Class
End Namespace
