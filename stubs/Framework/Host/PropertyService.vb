' Stand-in for the host's settings store TORTERIO.PropertyService: values from the program's appSettings.
Imports System.Configuration

Namespace TORTERIO
    Public Class PropertyService
        Public Shared Function [Get](ByVal key As String, ByVal defaultValue As String) As String
            Dim value As String = ConfigurationManager.AppSettings(key)
            Return If(value Is Nothing, defaultValue, value)
        End Function
    End Class
End Namespace
