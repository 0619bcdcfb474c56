' Stand-in for the host's business object TORTERIO.BLL.Uwm.Catalog: the header of a measure catalogue
' (t_umw_definitionen, berid 2) as the catalogue editor binds it (footer) and saves it (FMUmweltLayer.UpdateCatalog).
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace TORTERIO.BLL.Uwm
    Public Class Catalog
        Implements INotifyPropertyChanged

        Private m_Name As String
        Private m_Public As Boolean
        Private m_Description As String
        Private m_Administrators As String
        Private m_Responsibles As String
        Private m_Footer As String

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New(ByVal id As Integer, ByVal name As String, ByVal [public] As Boolean, ByVal description As String, ByVal administrators As String, ByVal responsibles As String, ByVal footer As String)
            Me.Id = id
            m_Name = name
            m_Public = [public]
            m_Description = description
            m_Administrators = administrators
            m_Responsibles = responsibles
            m_Footer = footer
        End Sub

        Public ReadOnly Property Id As Integer

        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                SetValue(m_Name, value)
            End Set
        End Property

        Public Property Description As String
            Get
                Return m_Description
            End Get
            Set(ByVal value As String)
                SetValue(m_Description, value)
            End Set
        End Property

        Public Property [Public] As Boolean
            Get
                Return m_Public
            End Get
            Set(ByVal value As Boolean)
                If value <> m_Public Then
                    m_Public = value
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Public"))
                End If
            End Set
        End Property

        ''' <summary>PNR list of the responsible persons, ';'-separated.</summary>
        Public Property Responsibles As String
            Get
                Return m_Responsibles
            End Get
            Set(ByVal value As String)
                SetValue(m_Responsibles, value)
            End Set
        End Property

        ''' <summary>PNR list of the administrators, ';'-separated.</summary>
        Public Property Administrators As String
            Get
                Return m_Administrators
            End Get
            Set(ByVal value As String)
                SetValue(m_Administrators, value)
            End Set
        End Property

        Public Property Footer As String
            Get
                Return m_Footer
            End Get
            Set(ByVal value As String)
                SetValue(m_Footer, value)
            End Set
        End Property

        Private Sub SetValue(ByRef field As String, ByVal value As String, <CallerMemberName> Optional ByVal propertyName As String = Nothing)
            If String.Equals(field, value) Then Return
            field = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
