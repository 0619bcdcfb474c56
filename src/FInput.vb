''' <summary>
''' Asks for one line of text: Text is the window caption, Caption the label before the field and
''' Value the text, preset by the caller and read back after OK.
''' </summary>
Public Class FInput

    Public Property Caption As String
        Get
            Return lblCaption.Text
        End Get
        Set(ByVal value As String)
            lblCaption.Text = value
        End Set
    End Property

    Public Property Value As String
        Get
            Return tbValue.Text
        End Get
        Set(ByVal value As String)
            tbValue.Text = value
        End Set
    End Property

    Private Sub FInput_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        tbValue.SelectAll()
        tbValue.Focus()
    End Sub

End Class
