''' <summary>
''' Empty Windows form class that serves as a common base for subforms.
''' </summary>
Public Class BaseSubform
    Inherits System.Windows.Forms.Form
End Class
