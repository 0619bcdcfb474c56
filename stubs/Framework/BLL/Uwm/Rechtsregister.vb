' Stand-in for the host's business object TORTERIO.BLL.Uwm.Rechtsregister: the head row of a register definition
' (t_umw_definitionen berid 100) or of a site's register (berid 200), bound to the editor's header.
Imports System.ComponentModel

Namespace TORTERIO.BLL.Uwm
    Public Class Rechtsregister
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private m_Name As String
        Private m_Description As String
        Private m_Footer As String
        Private m_GueltigBis As String

        ''' <summary>Definition (reference) row.</summary>
        Public Sub New(ByVal id As Integer, ByVal name As String, ByVal description As String, ByVal footer As String, ByVal gueltigBis As String, ByVal createDt As String)
            Me.Id = id
            m_Name = name
            m_Description = description
            m_Footer = footer
            m_GueltigBis = gueltigBis
            Me.CreateDt = createDt
        End Sub

        ''' <summary>Register of a site (instance row).</summary>
        Public Sub New(ByVal id As Integer, ByVal catalogIdRef As String, ByVal name As String, ByVal description As String, ByVal administrators As String,
                       ByVal responsibles As String, ByVal lastCheck As String, ByVal nextCheck As String, ByVal footer As String, ByVal createDt As String)
            Me.New(id, name, description, footer, "", createDt)
            Me.CatalogIdRef = CInt(Val(catalogIdRef))
            Me.Administrators = administrators
            Me.Responsibles = responsibles
            Me.LastCheck = lastCheck
            Me.NextCheck = nextCheck
        End Sub

        Public ReadOnly Property Id As Integer
        Public ReadOnly Property CatalogIdRef As Integer
        Public ReadOnly Property CreateDt As String
        Public ReadOnly Property Administrators As String = ""
        Public ReadOnly Property Responsibles As String = ""
        Public ReadOnly Property LastCheck As String = ""
        Public ReadOnly Property NextCheck As String = ""

        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                If value <> m_Name Then m_Name = value : OnPropertyChanged("Name")
            End Set
        End Property

        Public Property Description As String
            Get
                Return m_Description
            End Get
            Set(ByVal value As String)
                If value <> m_Description Then m_Description = value : OnPropertyChanged("Description")
            End Set
        End Property

        Public Property Footer As String
            Get
                Return m_Footer
            End Get
            Set(ByVal value As String)
                If value <> m_Footer Then m_Footer = value : OnPropertyChanged("Footer")
            End Set
        End Property

        Public Property gueltigBis As String
            Get
                Return m_GueltigBis
            End Get
            Set(ByVal value As String)
                If value <> m_GueltigBis Then m_GueltigBis = value : OnPropertyChanged("gueltigBis")
            End Set
        End Property

        Private Sub OnPropertyChanged(ByVal name As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        End Sub
    End Class
End Namespace
