' Stand-in for the host's business object TORTERIO.BLL.Uwm.CatalogGroup: a top group of a catalogue
' (t_umw_gruppen berid 3) or of a register (berid 110), whose name the grids edit in place.
Imports System.ComponentModel

Namespace TORTERIO.BLL.Uwm
    Public Class CatalogGroup
        Implements INotifyPropertyChanged

        Private m_Name As String

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New(ByVal id As Integer, ByVal catalogId As Integer, ByVal name As String)
            Me.Id = id
            Me.CatalogId = catalogId
            m_Name = name
        End Sub

        ''' <summary>t_umw_gruppen.autoid</summary>
        Public ReadOnly Property Id As Integer
        ''' <summary>t_umw_gruppen.catalogid</summary>
        Public ReadOnly Property CatalogId As Integer

        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                If String.Equals(m_Name, value) Then Return
                m_Name = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Name"))
            End Set
        End Property
    End Class
End Namespace
