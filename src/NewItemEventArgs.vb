' Carries a catalog identifier and up to two group identifiers as routed event data, fixed at
' construction and exposed only through read-only properties.
Imports PMRuntime.CatalogUI
Imports System.Windows

Public Class NewItemEventArgs
    Inherits System.Windows.RoutedEventArgs

    Private m_CatalogId As Integer
    Private m_CatalogGroupId As Integer
    Private m_CatalogUGroupId As Integer

#Region "Properties"
    Public ReadOnly Property CatalogId As Integer
        Get
            Return m_CatalogId
        End Get
    End Property

    Public ReadOnly Property CatalogGroupId As Integer
        Get
            Return m_CatalogGroupId
        End Get
    End Property

    ''' <summary>
    ''' Reads zero when the instance was built with the two-argument constructor.
    ''' </summary>
    Public ReadOnly Property CatalogUGroupId As Integer
        Get
            Return m_CatalogUGroupId
        End Get
    End Property

#End Region
    ''' <summary>
    ''' Leaves m_CatalogUGroupId at its Integer default of zero, so callers can't tell it apart from
    ''' an explicit zero.
    ''' </summary>
    Public Sub New(CatalogId As Integer, OGroupId As Integer)
        m_CatalogId = CatalogId
        m_CatalogGroupId = OGroupId
    End Sub

    Public Sub New(CatalogId As Integer, OGroupId As Integer, UGroupId As Integer)
        m_CatalogId = CatalogId
        m_CatalogGroupId = OGroupId
        m_CatalogUGroupId = UGroupId
    End Sub

End Class
