' Stand-in for the host program: it does the host's part and no more. It reads its settings, opens the
' project whose data source the plug-in names, sets up the rights stand-in and the plug-in manager
' (the plug-in registered under its type's full name before it is created), creates the container form
' and UwmMain, calls the plug-in's host methods, and runs. Its "Suche" button opens the host's search.
Imports System.Configuration
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure

Namespace Host
    Public Class HostForm
        Inherits Form

        Public ReadOnly MainMenu As New MenuStrip()
        Public ReadOnly HostBar As New ToolStrip()
        Public ReadOnly Tabs As New TabControl With {.Dock = DockStyle.Fill}
        Private ReadOnly m_Manager As PlugInManager

        Public Sub New(ByVal manager As PlugInManager)
            m_Manager = manager
            Text = "Host"
            ' Liberation Sans has the metrics of the Windows default font, so the plug-in's views lay out as designed.
            Font = New Font("Liberation Sans", 8.25F)
            Size = New Size(1100, 700)
            MainMenu.Items.Add("Datei").Enabled = False
            HostBar.Items.Add("Suche...", Nothing, AddressOf OpenSearch)
            Controls.Add(Tabs)
            Controls.Add(HostBar)
            Controls.Add(MainMenu)
            MainMenuStrip = MainMenu
        End Sub

        Public Sub AddPlugIn(ByVal plugin As AbstractPlugInUC, ByVal entry As PlugInEntry)
            Dim page As New TabPage(entry.TabName)
            plugin.Dock = DockStyle.Fill
            page.Controls.Add(plugin)
            Tabs.TabPages.Add(page)
            AddHandler entry.TabNameChanged, Sub() page.Text = entry.TabName
        End Sub

        Private Sub OpenSearch(ByVal sender As Object, ByVal e As EventArgs)
            Dim search As New TORTERIO.Search.SearchForm(m_Manager)
            search.Show(Me)
        End Sub
    End Class

    Public Module Program
        ''' <summary>Opens the project, creates the container form and the plug-in, as the host does.</summary>
        Public Function Start() As HostForm
            Dim dataSourceName As String = If(ConfigurationManager.AppSettings("DataSource"), "DRARALIO_SqlServer")
            Dim project As New XMLProject With {.Name = "Umweltmanagement"}
            project.AddDataSource(New TORTERIODataSource(dataSourceName))
            XMLProject.ActiveProject = project

            Dim manager As New PlugInManager()
            PlugInManager.Instance = manager
            manager.RegisterPlugIn(GetType(GarlaRen.UwmMain))
            Dim entry As PlugInEntry = manager.PlugIns(GetType(GarlaRen.UwmMain).FullName)

            Dim form As New HostForm(manager)
            Dim plugin As New GarlaRen.UwmMain()
            entry.Instance = plugin
            plugin.ContainerForm = form
            plugin.ContainerFormMenu = form.MainMenu
            plugin.PlugInManager = manager
            plugin.InitializeContainerForm()
            plugin.InitializePlugIn(Nothing, XMLDocument.XMLDoc.CurrentXMLDoc)
            form.AddPlugIn(plugin, entry)
            form.Text = entry.TabName
            Return form
        End Function

        <STAThread>
        Public Sub Main()
            Application.EnableVisualStyles()
            Application.Run(Start())
        End Sub
    End Module
End Namespace
