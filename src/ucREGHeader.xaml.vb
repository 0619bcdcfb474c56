''' <summary>
''' Empty code-behind with no members; what the control shows comes from its XAML.
''' </summary>
Public Class ucREGHeader

End Class
