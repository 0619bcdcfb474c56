' Stand-in for the host's business object TORTERIO.BLL.Uwm.CatalogUGroup: a sub group of a register definition
' (t_umw_gruppen berid 120, ogrpid = top group); the grid binds its name.
Imports System.ComponentModel

Namespace TORTERIO.BLL.Uwm
    Public Class CatalogUGroup
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private m_Name As String

        Public Sub New(ByVal id As Integer, ByVal catalogId As Integer, ByVal oGroupId As Integer, ByVal name As String)
            Me.Id = id
            Me.CatalogId = catalogId
            Me.OGroupId = oGroupId
            m_Name = name
        End Sub

        Public ReadOnly Property Id As Integer
        Public ReadOnly Property CatalogId As Integer
        Public ReadOnly Property OGroupId As Integer

        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                If value <> m_Name Then
                    m_Name = value
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Name"))
                End If
            End Set
        End Property
    End Class
End Namespace
