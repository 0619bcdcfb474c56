' Compares two legal registers picked by the user and lists the active items of the target
' register whose item definitions have no active counterpart in the source register. On load, both
' combo boxes are filled from the same definitions query and the grid columns are built. Nothing
' is queried for the grid until Start is pressed, which runs LoadDaten with the current
' selections. Every step catches its own errors and reports them through LogHandler.ShowError
' instead of throwing.
Imports TORTERIO.BLL
Imports TORTERIO.XMLStructure

Public Class FUeberpruefung
#Region "Deklarationen"
    ''' <summary>
    ''' Data source passed in by the caller, used for every query on this form.
    ''' </summary>
    Dim m_ds As TORTERIODataSource
    ''' <summary>
    ''' Holds the latest comparison result bound to the grid; it is replaced on each Start.
    ''' </summary>
    Dim m_dt As DataTable
#End Region

#Region "Konstruktoren"
    Public Sub New(ds As TORTERIODataSource)
        InitializeComponent()
        m_ds = ds
        ' Without this the grid would add a column for every field from item.*, not just the six
        ' defined in LoadStruktur.
        dgDaten.AutoGenerateColumns = False
    End Sub
#End Region

#Region "Form Handlings"
    Private Sub FUeberpruefung_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Both loads share one Try, so if filling the combos throws, the grid columns are
            ' never added.
            LoadComboRechtsregister()
            LoadStruktur()

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FUeberpruefung), "Fehler beim Laden " + ex.Message, ex)
        End Try
    End Sub
#End Region

#Region "Daten Handlings"
    Private Sub LoadStruktur()
        Try

            ' The fourth argument of each call must match a column name in LoadDaten's result
            ' (autoid, defname, ogrpname, ugrpname, paragraph, nr) for the cells to fill.
            FMCommon.AddTextboxColumnToDG(dgDaten, "colAutoID", "ID", "autoid", 10, 50, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgDaten, "colRegName", "Rechtsregistername", "defname", 10, 150, DataGridViewAutoSizeColumnsMode.Fill, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgDaten, "colOgrpName", "Obergruppe", "ogrpname", 10, 120, DataGridViewAutoSizeColumnsMode.Fill, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgDaten, "colUgrpName", "Untergruppe", "ugrpname", 10, 120, DataGridViewAutoSizeColumnsMode.Fill, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgDaten, "colParagraph", "Paragraph", "paragraph", 10, 80, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgDaten, "colnr", "NR.", "nr", 10, 50, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FUeberpruefung), "Fehler beim Laden der Struktur " + ex.Message, ex)
        End Try
    End Sub
    Private Sub LoadDaten()
        Try
            Dim qrystr As String = ""
            ' The left joins keep an item even when its catalog, upper group or lower group is
            ' missing; the name columns then come back empty.
            qrystr += "select def.Name as defname,ogrp.Name as ogrpname,ugrp.Name as ugrpname, item.* from t_umw_items item" + vbNewLine
            qrystr += "left join T_UMW_DEFINITIONEN def on def.AutoID = item.CatalogID" + vbNewLine
            qrystr += "left join T_UMW_GRUPPEN ogrp on ogrp.AutoID = item.CatalogOID" + vbNewLine
            qrystr += "left join T_UMW_GRUPPEN ugrp on ugrp.AutoID = item.CatalogUID" + vbNewLine
            qrystr += "where item.catalogidref=" & CLng(cmbRegNach.SelectedValue) & " and item.BerID = 130" & vbNewLine
            ' Example: with target 5 and source 3, an active BerID 130 item of register 5 is
            ' listed only if its ItemDefID occurs in no active BerID 130 item of register 3.
            qrystr += "and item.ItemDefID not in (select itemdefid from t_umw_items where BerID=130 and catalogidref=" & CLng(cmbRegVon.SelectedValue) & " and status is null)" & vbNewLine
            qrystr += "and item.status is null" + vbNewLine
            m_dt = m_ds.RunQuery(qrystr)
            dgDaten.DataSource = m_dt
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FUeberpruefung), "Fehler beim Laden der Daten " + ex.Message, ex)
        End Try
    End Sub
    Private Sub LoadComboRechtsregister()
        Try
            Dim mysql As String = "select * from t_umw_definitionen where status is null and berid=100"
            Dim dt1 As DataTable = m_ds.RunQuery(mysql)
            cmbRegVon.DisplayMember = "name"
            cmbRegVon.ValueMember = "autoid"
            cmbRegVon.DataSource = dt1
            ' A separate copy gives each combo its own binding position; with one shared table,
            ' picking in one box would move the other.
            Dim dt2 As DataTable = dt1.Copy
            cmbRegNach.DisplayMember = "name"
            cmbRegNach.ValueMember = "autoid"
            cmbRegNach.DataSource = dt2
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FUeberpruefung), "Fehler beim Befüllen der Auswahlbox " + vbNewLine + ex.Message, ex)
        End Try
    End Sub

#End Region

#Region "Control Eventsd"
    Private Sub dgDaten_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgDaten.CellContentClick
        Try
            ' Negative indexes mean a header was clicked, so there is no cell to act on.
            If e.RowIndex < 0 Then Exit Sub
            If e.ColumnIndex < 0 Then Exit Sub
            If dgDaten.Columns(e.ColumnIndex).Name = "colDelete" Then
                If MsgBox("Wollen Sie die Einheit wirklich löschen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                End If
            End If
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FUeberpruefung), "Fehler" + ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub
    ''' <summary>
    ''' The grid refreshes only here, so changing a combo selection alone leaves the old result on
    ''' screen.
    ''' </summary>
    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click
        LoadDaten()
    End Sub

#End Region


End Class
