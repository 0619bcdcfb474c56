' Declares part of a plug-in user control, registered through its class attributes under the name
' held in ProvidedName, which is also its security entry. It holds per-instance state such as a
' selected graph node, data source, security policies, header, object table and an integer id,
' plus shared text and data-source fields common to all instances. Designer-declared menu items
' and grid columns are kept here, and Dispose releases the designer component container before the
' base control.
Imports GarlaRen.ISHMeldungAPI


Imports TORTERIO.XMLStructure
Imports ISH.Localization
Imports TORTERIO.PlugInLib
Imports DocServerLib
Imports LROOESecure
Imports System.ComponentModel
Imports TORTERIO.BLL
Imports RKVView.BLL
Imports XMLStructure
Imports System.Windows.Forms
Imports CommonUIControls
Imports GarlaRen.LRZH.Abschliessung
Imports ISH.BLL.ISHAbstrBO
Imports ISH.BLL.ISHObject
Imports ISH.Enums
Imports TORTERIO.Wpf.Common
Imports System.Drawing

Imports CommonReports
Imports GarlaRen.Report
Imports GarlaRen.Portal
Imports GarlaRen.Portal.GarlaRenUeberpruefung


<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<ISH.PlugInLib.PlugInInfo((UwmMain.ProvidedName), False, (UwmMain.ProvidedName), False, "", False), ISH.PlugInLib.SecurityInfo(New String() {(UwmMain.ProvidedName)})> _
Partial Public Class UwmMain
    Inherits AbstractPlugInUC

    ''' <summary>
    ''' Must be a Const because attribute arguments have to be compile-time constants; the
    ''' PlugInInfo and SecurityInfo attributes above both read this value.
    ''' </summary>
    Public Const ProvidedName As String = "Umweltmanagement"
    Public Const ProvidedNameReg As String = "UmweltmanagementRechtsregister"
    Public Const ProvidedNameAlleAbschliessen As String = "UmweltmanagementAlleAbschliessen"
    Private m_SelectedGraphNode As TORTERIOGraphNode
    Private m_EventsEnabled As Boolean

    Private m_datasource As TORTERIODataSource
    Private m_SecPolicy As LROOESecurityPolicy
    Private m_SecPolicyRechtsregister As LROOESecurityPolicy

    Private m_Header As ucHeader
    Private m_ObjList As DataTable
    Private m_uid As Integer

    ''' <summary>
    ''' Shared fields hold one value per process, seen by every instance of the control, unlike the
    ''' m_ fields above, which are per instance.
    ''' </summary>
    Public Shared p_PlugInUeberschrift As String
    Public Shared p_HeaderUeberschrift As String
    Public Shared p_KatalogUeberschrift As String
    Public Shared p_KatalogSpalte2 As String
    Public Shared p_Rechtsregister As String
    ''' <summary>
    ''' Shared data source, separate from the per-instance m_datasource, so the two can refer to
    ''' different objects.
    ''' </summary>
    Public Shared p_ds As TORTERIODataSource

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Container for designer-created components; it stays Nothing when none were added, which is
    ''' why Dispose checks it first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmnuImportRechtsregister2016 As ToolStripMenuItem
    Friend WithEvents cmnuAnlagenSynch As ToolStripMenuItem
    Friend WithEvents ImportRechtsregister2017ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UpdateRechtsregister2018LROOEAufVirtuelleAutomAnlageToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UpdateDerPersonenZuEinerLiegenschaftToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LROOEBereinigungBearbeiterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UeberpruefungDoppelterEintraegeBearbeiterUndVerantwortungToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportRechtsregister2019ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PVAImportRechtsregisterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DataGridViewCheckBoxColumn1 As DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewLinkColumn1 As ISH.TORTERIO_LinkColumn
    Friend WithEvents DataGridViewLinkColumn2 As ISH.TORTERIO_LinkColumn
    Friend WithEvents cmbKataloge As ToolStripComboBox
    Friend WithEvents DatenAktualisierenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportRechtsregister2020ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents hlp As TORTERIO.BLL.TORTERIOHelpProvider
    Friend WithEvents ImportRechtsregister2021ToolStripMenuItem As ToolStripMenuItem

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed parts are released only on explicit disposal; on the finalizer path they may
        ' already be finalized.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Base disposal runs on both paths, after the container, so the inherited control still
        ' frees its own resources.
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
