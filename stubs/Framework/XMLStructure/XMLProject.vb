' Stand-in for the host's project and document model (TORTERIO.XMLStructure): the open project names its
' data sources; the graphic document is not rebuilt (it holds no selected objects here).
Imports TORTERIO.TORTERIOCollections

Namespace TORTERIO.XMLStructure
    Public Class ActiveProjectChangedEventArgs
        Inherits EventArgs
        Public Property OldProject As XMLProject
        Public Property NewProject As XMLProject
    End Class

    Public Class XMLProject
        Private Shared s_ActiveProject As XMLProject
        Private ReadOnly m_DataSources As New Dictionary(Of String, TORTERIODataSource)(StringComparer.OrdinalIgnoreCase)

        Public Shared Event ActiveProjectChanged(ByVal sender As Object, ByVal e As ActiveProjectChangedEventArgs)

        Public Property Name As String

        Public Shared Property ActiveProject As XMLProject
            Get
                Return s_ActiveProject
            End Get
            Set(ByVal value As XMLProject)
                Dim old As XMLProject = s_ActiveProject
                s_ActiveProject = value
                RaiseEvent ActiveProjectChanged(Nothing, New ActiveProjectChangedEventArgs With {.OldProject = old, .NewProject = value})
            End Set
        End Property

        Public Sub AddDataSource(ByVal ds As TORTERIODataSource)
            m_DataSources(ds.Name) = ds
        End Sub

        Public Function GetDataSource(ByVal name As String) As TORTERIODataSource
            Dim ds As TORTERIODataSource = Nothing
            m_DataSources.TryGetValue(name, ds)
            Return ds
        End Function
    End Class

    ''' <summary>A node of the graphic document (not rebuilt here).</summary>
    Public Class TORTERIOGraphNode
    End Class

    Namespace XMLDocument
        Public Class XMLDoc
            Public Shared Property CurrentXMLDoc As XMLDoc
            Public Property GraphDoc As TORTERIO2DEngine.TORTERIODocuments.TORTERIOGDocument
        End Class
    End Namespace
End Namespace

Namespace TORTERIO.TORTERIO2DEngine.TORTERIODocuments
    Public Class TORTERIOGDocument
        Public ReadOnly Property SelectedObjects As New TORTERIOHashArrayList()
    End Class
End Namespace

Namespace TORTERIO.TORTERIOCollections
    Public Class TORTERIOHashArrayList
        Inherits ArrayList
    End Class
End Namespace
