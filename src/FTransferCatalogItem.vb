' Dialog for transferring one catalog item into a group of another catalog with the same IDT
' value. The constructor loads the source catalog row, group and item, then fills the catalog
' combo. Selecting a catalog reloads the group combo, and OK is enabled only while groups are
' loaded. OK passes the source and target ids, the delete-source checkbox state and the current
' user id to FMUmweltLayer.TransferItem, then closes with DialogResult.OK; if the transfer fails,
' the dialog stays open.
Option Strict Off

Imports PlugInLib
Imports TORTERIO.BLL
Imports TORTERIO.XMLStructure

Public Class FTransferCatalogItem

  Private m_ds As TORTERIODataSource
  Private m_SrcCatalog As DataRow
  Private m_SrcCatalogGroup As Uwm.CatalogGroup
  Private m_SrcCatalogItem As Uwm.CatalogItem

  Private m_userid As Integer


  Public Sub New(ByVal ds As TORTERIODataSource, ByVal CatalogId As Integer, ByVal CatalogGroupId As Integer, ByVal ItemId As Integer)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Me.m_ds = ds
    Me.m_SrcCatalog = FMUmweltLayer.SelectCatalog(CatalogId, ds)
    Me.m_SrcCatalogGroup = FMUmweltLayer.SelectCatalogOGroup(CatalogId, CatalogGroupId, ds)
    Me.m_SrcCatalogItem = FMUmweltLayer.SelectItem(CatalogId, CatalogGroupId, ItemId, ds)

    ' FillCatalogs reads m_SrcCatalog and m_ds, so both must be assigned before this call.
    Me.FillCatalogs()

    m_userid = DRARALIOSecurityProvider.CurrentUser.ID

  End Sub


  Private Sub FillCatalogs()
    Try

      Dim tbl As DataTable = FMUmweltLayer.SelectCatalogs(CStr(m_SrcCatalog("IDT")), m_ds)
      ' Lists only catalogs with the source's IDT, excluding the source itself and sorted by Name;
      ' for a source IDN of 7 the filter reads "IDN<>7".
      Dim dv As New DataView(tbl, "IDN<>" & m_SrcCatalog("IDN"), "Name", DataViewRowState.CurrentRows)

      Me.cmbCatalogs.DisplayMember = "Name"
      Me.cmbCatalogs.ValueMember = "IDN"
      ' ValueMember is set before DataSource so that SelectedValue yields the IDN column rather
      ' than a whole row.
      Me.cmbCatalogs.DataSource = dv

      For Each drv As DataRowView In dv

        Dim policy As DRARALIOSecurityPolicy
        policy = DRARALIOSecurityProvider.GetInheritedSecPolicyProjectDependend("Umweltmanagement", drv("IDT"))

        ' Catalogs the user cannot write to stay in the list but are never preselected; the PNR
        ' check is a substring test on the Administrators and Responsibles text.
        If policy.AllowWrite = False AndAlso drv("Administrators").ToString.Contains(DRARALIOSecurityProvider.CurrentUser.PNR) = False AndAlso drv("Responsibles").ToString.Contains(DRARALIOSecurityProvider.CurrentUser.PNR) = False Then
          Continue For
        End If

        ' Preselects the first writable catalog whose name matches the source's name, ignoring
        ' case; without a match the combo keeps its default selection.
        If drv("Name").ToString.ToLower = m_SrcCatalog("Name").ToString.ToLower Then
          Me.cmbCatalogs.SelectedValue = drv("IDN")
          Exit For
        End If

      Next

    Catch ex As Exception
      TORTERIO.LogHandler.ShowError(GetType(FTransferCatalogItem), "Fehler beim Laden der Kataloge " & ex.Message, ex)
    End Try
  End Sub

  Private Sub cmbCatalogs_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCatalogs.SelectedValueChanged
    Try

      ' Group loading runs only when the combo's SelectedValue is present and numeric.
      If Not Me.cmbCatalogs.SelectedValue Is Nothing AndAlso IsNumeric(Me.cmbCatalogs.SelectedValue) Then


        Dim tbl As DataTable = FMUmweltLayer.SelectCatalogOGroups(CInt(cmbCatalogs.SelectedValue), m_ds)
        Dim dv As New DataView(tbl, "", "OGroup", DataViewRowState.CurrentRows)

        Me.cmbGroups.DisplayMember = "OGroup"
        Me.cmbGroups.ValueMember = "IDN"
        Me.cmbGroups.DataSource = dv

        Me.cmbGroups.Enabled = True

      Else
        Me.cmbGroups.Enabled = False
        Me.cmbGroups.DataSource = Nothing
      End If

      ' OK follows the group combo, so a transfer can't start without a target group list.
      Me.cmdOK.Enabled = Me.cmbGroups.Enabled

    Catch ex As Exception
      Me.cmbGroups.Enabled = False
      Me.cmbGroups.DataSource = Nothing
      Me.cmdOK.Enabled = False
      TORTERIO.LogHandler.ShowError(GetType(FTransferCatalogItem), "Fehler beim Laden der Gruppen " & ex.Message, ex)
    End Try
  End Sub


  Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    Try

      FMUmweltLayer.TransferItem(CInt(m_SrcCatalog("IDN")), m_SrcCatalogGroup.Id, _
                                 m_SrcCatalogItem.Id, CInt(Me.cmbCatalogs.SelectedValue), CInt(Me.cmbGroups.SelectedValue), _
                                 Me.chkDeleteSrc.Checked, CStr(m_SrcCatalog("IDT")), _
                                 Me.m_ds, m_userid)

      Me.DialogResult = Windows.Forms.DialogResult.OK
      Me.Close()

    Catch ex As Exception
      ' The dialog stays open with no DialogResult set, so the user can retry or cancel.
      MsgBox("Fehler beim Übertragen des Eintrags!" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Fehler...")

    End Try
  End Sub

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

End Class
