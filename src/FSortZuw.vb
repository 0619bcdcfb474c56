' A form that assigns one catalog item to a top group and a subgroup. On load, the catalog's top
' groups (berid 110) fill cmbObergrp, and each change of that selection reloads cmbUntergrp with
' the subgroups (berid 120) whose ogrpid is the chosen top group. Saving writes both selected ids
' into the item's row, and every step reports failures through LogHandler.ShowError instead of
' throwing.
Imports TORTERIO
Imports TORTERIO.XMLStructure

Public Class FSortZuw

    Private m_ds As TORTERIODataSource
    Private m_CatalogID As Integer
    Private m_ItemAutoid As Integer


    Public Sub New(ByVal ds As TORTERIODataSource, ByVal catalogid As Integer, _
                  ByVal ItemAutoid As Integer)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_ds = ds
        m_CatalogID = catalogid
        m_ItemAutoid = ItemAutoid

    End Sub

    Private Sub FSortZuw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            LoadObergrp()

        Catch ex As Exception
            LogHandler.ShowError(GetType(FSortZuw), "Fehler beim Laden der Seite " + ex.Message, ex)
        End Try

    End Sub

   
    Private Sub LoadObergrp()

        Try

            Dim Sql As String = "select * from t_umw_gruppen where catalogid=" & m_CatalogID & " and berid=" & 110

            Dim dt As DataTable = m_ds.RunQuery(Sql)

            ' The display and value members are set before DataSource so that SelectedValue
            ' returns the Autoid column rather than a whole row.
            cmbObergrp.DisplayMember = "name"
            cmbObergrp.ValueMember = "Autoid"
            ' Binding the table selects its first row, which raises SelectedIndexChanged and so
            ' fills the subgroup list right away.
            cmbObergrp.DataSource = dt

        Catch ex As Exception
            LogHandler.ShowError(GetType(FSortZuw), "Fehler beim Laden der Obergruppe " + ex.Message, ex)
        End Try

    End Sub

    Private Sub LoadUntergrppe()

        Try

            ' If no top group is selected, SelectedValue is Nothing and CInt gives 0, so the query
            ' then asks for ogrpid=0.
            Dim Sql As String = "select * from t_umw_gruppen where catalogid=" & m_CatalogID & " and berid=" & 120 & " and ogrpid=" & CInt(cmbObergrp.SelectedValue)

            Dim dt As DataTable = m_ds.RunQuery(Sql)

            cmbUntergrp.DisplayMember = "name"
            cmbUntergrp.ValueMember = "autoid"
            cmbUntergrp.DataSource = dt

        Catch ex As Exception
            LogHandler.ShowError(GetType(FSortZuw), "Fehler beim Laden der Untergruppe " + ex.Message, ex)
        End Try

    End Sub

    Private Sub cmbObergrp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbObergrp.SelectedIndexChanged
        LoadUntergrppe()
    End Sub

    Private Sub cmbUntergrp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbUntergrp.SelectedIndexChanged

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        Try

            ' This updates only the t_umw_items row whose autoid is the item passed to the
            ' constructor, setting catalogOid to the top group and catalogUid to the subgroup.
            Dim i As New BLL.InsertUpateManager(m_ds, "t_umw_items")
            i.AddDataParameter("catalogOid", cmbObergrp.SelectedValue)
            i.AddDataParameter("catalogUid", cmbUntergrp.SelectedValue)
            i.AddWhereParameter("autoid", m_ItemAutoid)
            i.PerformUpdate()

            MsgBox("Speichern erfolgreich", MsgBoxStyle.Information)

        Catch ex As Exception
            LogHandler.ShowError(GetType(FSortZuw), "Fehler beim Sortieren " + ex.Message, ex)
        End Try

    End Sub
End Class
