Imports System.Windows
Imports System.Windows.Controls

Partial Public Class ucCatalogHeader

    ''' <summary>
    ''' Standardkonstruktor
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    Private Sub ucCatalogHeader_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Expansion is set only on Loaded, so footer text assigned later changes nothing until
        ' the control loads again.
        expFooter.IsExpanded = txtFooter.Text.Length > 0

    End Sub

End Class
