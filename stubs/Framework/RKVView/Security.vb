' Stand-in for the host's sign-in and rights service (TORTERIO.RKVView.DRARALIOSecurityProvider). Not rebuilt:
' it returns the current user and, per key (and per site), a policy taken from the start program's settings:
'   UserId, UserPnr, UserName; Rights.<key> and Rights.<key>.<rkvId> = "GroupLevel,AllowRead,AllowWrite".
' The default lets an administrator try every job (GroupLevel 100, read and write).
Imports System.Configuration

Namespace Secure.[Interface]
    Public Interface ISecurityPolicy
        ReadOnly Property AllowRead As Boolean
        ReadOnly Property AllowWrite As Boolean
        ReadOnly Property GroupLevel As Integer
    End Interface
End Namespace

Namespace TORTERIO.RKVView
    Public Class DRARALIOSecurityPolicy
        Implements Secure.[Interface].ISecurityPolicy

        Public Sub New(ByVal groupLevel As Integer, ByVal allowRead As Boolean, ByVal allowWrite As Boolean)
            Me.GroupLevel = groupLevel
            Me.AllowRead = allowRead
            Me.AllowWrite = allowWrite
        End Sub

        Public ReadOnly Property AllowRead As Boolean Implements Secure.[Interface].ISecurityPolicy.AllowRead
        Public ReadOnly Property AllowWrite As Boolean Implements Secure.[Interface].ISecurityPolicy.AllowWrite
        Public ReadOnly Property GroupLevel As Integer Implements Secure.[Interface].ISecurityPolicy.GroupLevel

        Public Shared Function Parse(ByVal text As String) As DRARALIOSecurityPolicy
            Dim parts As String() = text.Split(","c)
            Return New DRARALIOSecurityPolicy(CInt(parts(0).Trim()), CBool(parts(1).Trim()), CBool(parts(2).Trim()))
        End Function
    End Class

    Public Class DRARALIOUser
        Public Property ID As Integer
        Public Property PNR As String
        Public Property Name As String
    End Class

    Public Class DRARALIOSecurityProvider
        ''' <summary>Policies by key ("key" or "key.rkvId"); filled from the settings, the host may change them.</summary>
        Public Shared ReadOnly Property Policies As New Dictionary(Of String, DRARALIOSecurityPolicy)(StringComparer.OrdinalIgnoreCase)
        Public Shared Property CurrentUser As New DRARALIOUser With {
            .ID = CInt(Setting("UserId", "1")), .PNR = Setting("UserPnr", "1000001"), .Name = Setting("UserName", "Administrator")}

        Shared Sub New()
            For Each key As String In ConfigurationManager.AppSettings.AllKeys
                If key.StartsWith("Rights.", StringComparison.OrdinalIgnoreCase) Then
                    Policies(key.Substring(7)) = DRARALIOSecurityPolicy.Parse(ConfigurationManager.AppSettings(key))
                End If
            Next
        End Sub

        Private Shared Function Setting(ByVal key As String, ByVal defaultValue As String) As String
            Dim value As String = ConfigurationManager.AppSettings(key)
            Return If(String.IsNullOrEmpty(value), defaultValue, value)
        End Function

        Public Shared Function GetInheritedSecPolicy(ByVal key As String) As DRARALIOSecurityPolicy
            Dim policy As DRARALIOSecurityPolicy = Nothing
            If Policies.TryGetValue(key, policy) Then Return policy
            Return New DRARALIOSecurityPolicy(100, True, True)
        End Function

        ''' <summary>
        ''' The policy of a key for one site or object (rkv id "liegid" or "liegid-objid"): an object without an
        ''' own entry inherits its site's, a site without one the key's.
        ''' </summary>
        Public Shared Function GetInheritedSecPolicyProjectDependend(ByVal key As String, ByVal rkvId As Object) As DRARALIOSecurityPolicy
            Dim policy As DRARALIOSecurityPolicy = Nothing
            Dim id As String = Convert.ToString(rkvId)
            If Policies.TryGetValue(key & "." & id, policy) Then Return policy
            If id.Contains("-") AndAlso Policies.TryGetValue(key & "." & id.Split("-"c)(0), policy) Then Return policy
            Return GetInheritedSecPolicy(key)
        End Function
    End Class
End Namespace
