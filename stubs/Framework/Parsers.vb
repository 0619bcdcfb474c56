' Stand-in for the host's value parsers (TORTERIO.Parsers): the interface that import parsers implement.
Namespace TORTERIO.Parsers
    Public Interface IParser
        ReadOnly Property ErrorText As String
        Function Parse(ByVal val As Object) As Boolean
        ReadOnly Property AllowNull As Boolean
    End Interface
End Namespace
