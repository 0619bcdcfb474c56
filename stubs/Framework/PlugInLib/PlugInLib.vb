' Stand-in for the host's plug-in library (TORTERIO.PlugInLib): the base class of a plug-in, its container
' form and the plug-in manager with its plug-ins, search providers and help.
Imports System.ComponentModel
Imports TORTERIO.RKVView

Namespace TORTERIO.PlugInLib
    <AttributeUsage(AttributeTargets.Class)>
    Public Class PlugInInfoAttribute
        Inherits Attribute
        Public ReadOnly Property Name As String
        Public ReadOnly Property TabName As String
        Public Sub New(ByVal name As String, ByVal showInMenu As Boolean, ByVal tabName As String, ByVal singleInstance As Boolean, ByVal iconName As String, ByVal autoStart As Boolean)
            Me.Name = name
            Me.TabName = tabName
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class SecurityInfoAttribute
        Inherits Attribute
        Public ReadOnly Property Keys As String()
        Public Sub New(ByVal keys As String())
            Me.Keys = keys
        End Sub
    End Class

    Public Interface IPlugIn
        Property ContainerForm As Form
    End Interface

    Public Class AbstractPlugInUC
        Inherits UserControl
        Implements IPlugIn

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property ContainerForm As Form Implements IPlugIn.ContainerForm

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property ContainerFormMenu As MenuStrip

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property PlugInManager As PlugInManager

        Public Overridable Sub SelectedGraphElementsChanged(ByVal selected As TORTERIO.TORTERIOCollections.TORTERIOHashArrayList)
        End Sub
        Public Overridable Sub GraphDocChanged(ByVal graphDoc As TORTERIO.TORTERIO2DEngine.TORTERIODocuments.TORTERIOGDocument)
        End Sub
        Public Overridable Sub InitializeContainerForm()
        End Sub
        Public Overridable Function InitializePlugIn(ByVal graphDoc As TORTERIO.TORTERIO2DEngine.TORTERIODocuments.TORTERIOGDocument, ByVal currXMLDoc As TORTERIO.XMLStructure.XMLDocument.XMLDoc) As Boolean
            Return True
        End Function
        Public Overridable Function ShutDownPlugIn() As Boolean
            Return True
        End Function
        Public Overridable Sub XMLDocChanged(ByVal currXMLDoc As TORTERIO.XMLStructure.XMLDocument.XMLDoc)
        End Sub
    End Class

    ''' <summary>A registered plug-in: its type's full name, its tab caption and, once created, its control.</summary>
    Public Class PlugInEntry
        Private m_TabName As String
        Public Property TypeName As String
        ''' <summary>The tab caption; the host shows a new caption at once (TabNameChanged).</summary>
        Public Property TabName As String
            Get
                Return m_TabName
            End Get
            Set(ByVal value As String)
                m_TabName = value
                RaiseEvent TabNameChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Public Event TabNameChanged As EventHandler
        Public Property Instance As AbstractPlugInUC
    End Class

    Public Class PlugInManager
        Public Shared Property Instance As PlugInManager
        Public Shared Property AppDataPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TORTERIO")

        Public ReadOnly Property PlugIns As New Dictionary(Of String, PlugInEntry)
        Public ReadOnly Property SearchProviders As New Dictionary(Of Guid, TORTERIO.Search.SearchProviderBase)
        Public ReadOnly Property SecurityProvider As New DRARALIOSecurityProvider()

        Public Sub RegisterPlugIn(ByVal pluginType As Type)
            Dim info = CType(Attribute.GetCustomAttribute(pluginType, GetType(PlugInInfoAttribute)), PlugInInfoAttribute)
            PlugIns(pluginType.FullName) = New PlugInEntry With {.TypeName = pluginType.FullName, .TabName = If(info Is Nothing, pluginType.Name, info.TabName)}
        End Sub

        ''' <summary>Shows the help topic asked for (the host's help file is not to be had: a message names its address).</summary>
        Public Sub ShowHelp(ByVal owner As Control, ByVal url As String)
            MessageBox.Show(owner, "Hilfethema:" & vbNewLine & url, "Hilfe", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
    End Class
End Namespace
