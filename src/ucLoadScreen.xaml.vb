Imports System.Windows
Imports System.Windows.Controls

Partial Public Class ucLoadScreen

    ''' <summary>
    ''' InitializeComponent must run first, so Label1 exists before any caller sets its content.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub
End Class
