' Stand-ins for small host services: error log and message (TORTERIO.LogHandler), session values
' (TORTERIO.SessionService), clipboard helper (TORTERIO.Utilites.Clipboard).
Namespace TORTERIO
    Public Class LogHandler
        ''' <summary>Where errors are written; the host's log file.</summary>
        Public Shared Property LogFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "TORTERIO.log")
        ''' <summary>When False, ShowError only logs (unattended runs).</summary>
        Public Shared Property ShowMessages As Boolean = True

        Public Shared Sub LogError(ByVal source As Type, ByVal message As String, ByVal ex As Exception)
            IO.File.AppendAllText(LogFile, String.Format("{0:u} {1}: {2}{3}{4}{3}", Now, If(source Is Nothing, "", source.FullName), message, Environment.NewLine, ex))
        End Sub

        Public Shared Sub ShowError(ByVal source As Type, ByVal message As String, ByVal ex As Exception)
            LogError(source, message, ex)
            If ShowMessages Then MessageBox.Show(message, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Class

    Public Class SessionValueChangedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal key As String, ByVal oldValue As Object, ByVal newValue As Object)
            Me.Key = key
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
        Public ReadOnly Property Key As String
        Public ReadOnly Property OldValue As Object
        Public ReadOnly Property NewValue As Object
    End Class

    Public Class SessionService
        Private Shared ReadOnly s_Values As New Dictionary(Of String, Object)
        Public Shared Event SessionValueChanged(ByVal sender As Object, ByVal e As SessionValueChangedEventArgs)

        Public Shared Function GetValue(ByVal key As String) As Object
            Dim value As Object = Nothing
            s_Values.TryGetValue(key, value)
            Return value
        End Function

        Public Shared Sub SetValue(ByVal key As String, ByVal value As Object)
            Dim old As Object = GetValue(key)
            s_Values(key) = value
            RaiseEvent SessionValueChanged(Nothing, New SessionValueChangedEventArgs(key, old, value))
        End Sub
    End Class

    Namespace Utilites
        Public Class Clipboard
            Public Shared Sub SetText(ByVal text As String)
                Try
                    System.Windows.Forms.Clipboard.SetText(text)
                Catch ex As Exception
                    LogHandler.LogError(GetType(Clipboard), "Clipboard", ex)
                End Try
            End Sub
        End Class
    End Namespace
End Namespace
