<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BaseSubform
    Inherits System.Windows.Forms.Form

    'Für die Designerunterstützung ist diese Methode erforderlich.
    Private Sub InitializeComponent()
        '
        'BaseSubform
        '
        Me.ClientSize = New System.Drawing.Size(672, 445)
        Me.Name = "BaseSubform"

    End Sub
End Class
