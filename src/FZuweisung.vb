Imports TORTERIO
Imports System.Data.Common

Public Class FZuweisung
    ''' <summary>
    ''' Data source passed in by the caller; every query, parameter and insert in this form goes
    ''' through it.
    ''' </summary>
    Private m_ds As XMLStructure.TORTERIODataSource
    Public Sub New(ds As XMLStructure.TORTERIODataSource)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_ds = ds
        ' The grid shows only its designer-defined columns. Table columns without a grid column,
        ' such as objekttyp and liegid, stay reachable through each row's DataBoundItem.
        dgZuweisung.AutoGenerateColumns = False
    End Sub

    Private Sub FZuweisung_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' LoadCombos must run first, because LoadDgZuweisung filters by
            ' cmbFromDef.SelectedValue.
            LoadCombos()
            LoadDgZuweisung()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub LoadCombos()
        Try
            ' Only definitions with berid 100 and no status are offered, and the same list feeds
            ' both the source and the target combo.
            Dim sql As String = "select * from t_umw_definitionen where berid = 100 and status is null"
            Dim dt As DataTable = m_ds.RunQuery(sql)
            cmbToDef.DisplayMember = "name"
            cmbToDef.ValueMember = "autoid"
            cmbToDef.DataSource = dt
            ' A copy gives the target combo its own data source, so its selection is not tied to
            ' the source combo's position through a shared binding.
            Dim dt2 As DataTable = dt.Copy
            cmbFromDef.DisplayMember = "name"
            cmbFromDef.ValueMember = "autoid"
            cmbFromDef.DataSource = dt2
        Catch ex As Exception
            LogHandler.LogError(GetType(FZuweisung), "Fehler beim Befüllen der Combos", ex)
        End Try
    End Sub
    Private Sub LoadDgZuweisung()
        Try
            'Relevante Verpflichtungen aus gruppen ziehen (im bereich Items nach relevanteVerpflichtung filtern)

            Dim sql As String

            sql = "select * from t_umw_gruppen where berid=" & 110 & " and catalogid=@catalogid and (status is null or status <> 'del') "

            ' Columns are added without a type, so they are String columns and every copied value
            ' is stored as text.
            Dim dt As New DataTable

            dt.Columns.Add("autoid")
            dt.Columns.Add("unterscheidung")
            dt.Columns.Add("ogrp")
            dt.Columns.Add("ugrp")
            dt.Columns.Add("ogrpID")
            dt.Columns.Add("ugrpID")
            dt.Columns.Add("name")
            dt.Columns.Add("sortierung")
            dt.Columns.Add("nr")
            dt.Columns.Add("paragraph")
            dt.Columns.Add("relevanteVerpflichtung")
            dt.Columns.Add("verpflichtungwie")
            dt.Columns.Add("Verantwortungsbemerkung")
            dt.Columns.Add("Verantwortung")
            dt.Columns.Add("Bearbeiter")
            dt.Columns.Add("Termin")
            dt.Columns.Add("Erinnerung")

            dt.Columns.Add("freigegeben")
            dt.Columns.Add("objekttyp")
            dt.Columns.Add("liegid")
            ' Source groups are the rows with berid 110 whose catalogid equals the selected source
            ' definition.
            Dim dtSource As DataTable = m_ds.RunQuery(sql, New DbParameter() {m_ds.GetNewParameter("@catalogid", cmbFromDef.SelectedValue)})

            For Each dr As DataRow In dtSource.Rows
                'neue zeile im Ziel datatable 
                Dim newRow As DataRow
                newRow = dt.NewRow
                newRow.Item("name") = dr.Item("name")
                newRow.Item("sortierung") = dr.Item("sortierung")
                newRow.Item("autoid") = dr.Item("autoid")
                newRow.Item("unterscheidung") = "O"

                newRow.Item("ogrp") = dr.Item("name")
                newRow.Item("ogrpID") = dr.Item("autoid")

                dt.Rows.Add(newRow)
                ' Subgroups are the berid 120 rows that point at this group through ogrpid.
                sql = "select * from t_umw_gruppen where berid=" & 120 & " and ogrpid=@ogrpid and (status is null or status <> 'del') "
                Dim dt1 As DataTable = m_ds.RunQuery(sql, New DbParameter() {m_ds.GetNewParameter("@ogrpid", dr.Item("autoid"))})
                For Each dr1 As DataRow In dt1.Rows
                    newRow = dt.NewRow
                    newRow.Item("name") = dr1.Item("name")
                    newRow.Item("sortierung") = dr1.Item("sortierung")
                    newRow.Item("autoid") = dr1.Item("autoid")
                    newRow.Item("unterscheidung") = "U"

                    newRow.Item("ogrp") = dr.Item("name")
                    newRow.Item("ugrp") = dr1.Item("name")
                    newRow.Item("OgrpID") = dr.Item("sortierung")
                    newRow.Item("UgrpID") = dr1.Item("sortierung")
                    dt.Rows.Add(newRow)

                    '''Items

                    Dim spa As String = "select autoid,nr,paragraph,relevanteVerpflichtung,freigegeben,objekttyp,liegid,verpflichtungwie,Verantwortungsbemerkung,Verantwortung,Bearbeiter,Termin,ERinnerung" & vbNewLine
                    spa &= " from t_umw_items where berid=" & 130 & " and catalogidref=@catalogidref" & vbNewLine
                    spa &= " and catalogoid=@catalogoid and cataloguid=@cataloguid and (status is null or status <> 'del') "

                    ' Items are matched on three keys: the source group's catalogid, the
                    ' subgroup's ogrpid and the subgroup's autoid.
                    Dim dts As DataTable = m_ds.RunQuery(spa, New DbParameter() {m_ds.GetNewParameter("@catalogidref", dr.Item("catalogid")), m_ds.GetNewParameter("@catalogoid", dr1.Item("ogrpid")), m_ds.GetNewParameter("@cataloguid", dr1.Item("autoid"))})
                    For Each drs As DataRow In dts.Rows
                        newRow = dt.NewRow
                        newRow.Item("autoid") = drs.Item("autoid")
                        newRow.Item("unterscheidung") = "I"
                        newRow.Item("nr") = drs.Item("nr")
                        newRow.Item("paragraph") = drs.Item("paragraph")
                        newRow.Item("relevanteVerpflichtung") = drs.Item("relevanteVerpflichtung")
                        newRow.Item("verpflichtungwie") = drs.Item("verpflichtungwie")
                        newRow.Item("Verantwortungsbemerkung") = drs.Item("Verantwortungsbemerkung")
                        newRow.Item("Verantwortung") = drs.Item("Verantwortung")
                        newRow.Item("Bearbeiter") = drs.Item("Bearbeiter")
                        newRow.Item("Termin") = drs.Item("Termin")
                        newRow.Item("Erinnerung") = drs.Item("Erinnerung")

                        ' Each item row repeats its group and subgroup names, so it carries the
                        ' names needed to place it under another definition.
                        newRow.Item("ogrp") = dr.Item("name")
                        newRow.Item("ugrp") = dr1.Item("name")
                        newRow.Item("OgrpID") = dr.Item("sortierung")
                        newRow.Item("UgrpID") = dr1.Item("sortierung")

                        newRow.Item("freigegeben") = drs.Item("freigegeben")
                        newRow.Item("objekttyp") = drs.Item("objekttyp")
                        newRow.Item("liegid") = drs.Item("liegid")


                        dt.Rows.Add(newRow)
                    Next
                Next

            Next
            dgZuweisung.DataSource = dt
        Catch ex As Exception
            LogHandler.LogError(GetType(FZuweisung), "Fehler beim Laden der Tabelle", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Locks the selection checkbox on every row not marked I, so only items can be ticked for
    ''' assignment.
    ''' </summary>
    Private Sub dgZuweisung_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgZuweisung.CellFormatting
        Try


            If dgZuweisung.Columns(e.ColumnIndex).Name = "colSelected" Then
                If dgZuweisung.Rows(e.RowIndex).Cells("colUnterscheidung").Value = "I" Then
                Else
                    dgZuweisung.Rows(e.RowIndex).Cells("colSelected").ReadOnly = True
                End If
            End If
        Catch ex As Exception
            LogHandler.LogError(GetType(FZuweisung), "Fehler beim Formatieren der Tabelle", ex)
        End Try
    End Sub

    ''' <summary>
    ''' For each ticked row, makes sure the target group and subgroup exist, computes the next nr
    ''' and sortierung in the target, and inserts the item if that subgroup does not already hold
    ''' the same relevanteVerpflichtung.
    ''' </summary>
    Private Sub cmdZuweisen_Click(sender As Object, e As EventArgs) Handles cmdZuweisen.Click
        Try
            Dim success As Boolean = False
            ' Copying within the same definition is refused.
            If cmbFromDef.SelectedValue <> cmbToDef.SelectedValue Then ' andere katalogid

                Dim toAutoId As Integer = CType(cmbToDef.SelectedValue, Integer)

                For Each dr As DataGridViewRow In dgZuweisung.Rows
                    Dim drv As DataRowView = dr.DataBoundItem
                    If dr.Cells("colSelected").Value = True Then
                        Dim sqlKat As String
                        sqlKat = "select autoid from t_umw_definitionen where autoid=@autoid"
                        ' This lookup only confirms that the target definition exists, so toKatId
                        ' ends up equal to toAutoId.
                        Dim dt1 As DataTable = m_ds.RunQuery(sqlKat, New DbParameter() {m_ds.GetNewParameter("@autoid", cmbToDef.SelectedValue)})

                        If dt1.Rows.Count > 0 Then
                            Dim toKatId As Integer = dt1.Rows(0).Item("autoid")
                            Dim toOgrpAutoId As Integer = BLL.FMUmweltRechtsregisterLayer.SelectOGroupIdByName(m_ds, toAutoId, dr.Cells("colOGrp").Value)
                            ' A result of -1 is taken as not found, and the group is then created
                            ' by name under the target definition.
                            If toOgrpAutoId = -1 Then
                                toOgrpAutoId = BLL.FMUmweltRechtsregisterLayer.InsertOGroup(toAutoId, dr.Cells("colOGrp").Value, m_ds)
                            End If
                            Dim toUgrpAutoId As Integer = BLL.FMUmweltRechtsregisterLayer.SelectUGroupIdByName(m_ds, toAutoId, toOgrpAutoId, dr.Cells("colUGrp").Value)
                            If toUgrpAutoId = -1 Then
                                toUgrpAutoId = BLL.FMUmweltRechtsregisterLayer.InsertUGroup(toAutoId, toOgrpAutoId, dr.Cells("colUGrp").Value, m_ds)
                            End If

                            Dim sql As String
                            ' Rows are ordered by sortierung as an integer, descending, so row 0
                            ' holds the highest sortierung. Its nr, not the highest nr overall, is
                            ' the base for NextItemNr.
                            sql = "select sortierung as sort,nr as maxnr from t_umw_items where catalogidref=@catalogidref and berid=" & 130 & vbNewLine
                            sql = sql & " order by convert( int,Sortierung) desc"
                            Dim dt3 As DataTable = m_ds.RunQuery(sql, New DbParameter() {m_ds.GetNewParameter("@catalogidref", cmbToDef.SelectedValue)})
                            ' Example: if the top row has sort 7 and maxnr 12, the new item gets
                            ' nr 13 and sortierung 8. An empty target starts both at 1.
                            Dim NextItemNr As Integer = If(dt3.Rows.Count = 0, 1, dt3.Rows(0).Item("maxnr") + 1)

                            Dim NextItemSort As Integer = If(dt3.Rows.Count = 0, 1, dt3.Rows(0).Item("Sort") + 1)


                            Dim spa As String

                            spa = "select * from t_umw_items where catalogidref=" & toAutoId & " and catalogOid=" & toOgrpAutoId & vbNewLine
                            spa &= " and catalogUid=" & toUgrpAutoId & " and berid=" & 130 & " and relevanteVerpflichtung=@verpfl  and (status is null or status <> 'del') "

                            ' Duplicate check: a non-deleted item with the same
                            ' relevanteVerpflichtung in the target group and subgroup blocks the
                            ' insert and shows a notice instead.
                            Dim dts As DataTable = m_ds.RunQuery(spa, New DbParameter() {m_ds.GetNewParameter("@verpfl", dr.Cells("colRelVerpf").Value)})

                            If dts.Rows.Count = 0 Then
                                Dim insManager As New BLL.InsertUpateManager(m_ds, "T_UMW_ITEMS")
                                insManager.AddDataParameter("catalogid", toKatId)
                                insManager.AddDataParameter("catalogOid", toOgrpAutoId)
                                insManager.AddDataParameter("catalogUid", toUgrpAutoId)
                                insManager.AddDataParameter("berid", 130)
                                insManager.AddDataParameter("relevanteVerpflichtung", dr.Cells("colRelVerpf").Value)
                                insManager.AddDataParameter("catalogIDRef", cmbToDef.SelectedValue)
                                insManager.AddDataParameter("paragraph", dr.Cells("colparagraph").Value)
                                insManager.AddDataParameter("nr", NextItemNr)
                                insManager.AddDataParameter("sortierung", NextItemSort)
                                insManager.AddDataParameter("verpflichtungwie", dr.Cells("colverpflichtungwie").Value)
                                insManager.AddDataParameter("VerantwortungsBemerkung", dr.Cells("colVerantwortungbemerkung").Value)
                                insManager.AddDataParameter("Verantwortung", dr.Cells("colVerantwortung").Value)
                                insManager.AddDataParameter("Bearbeiter", dr.Cells("colBearbeiter").Value)
                                insManager.AddDataParameter("Termin", dr.Cells("colTermin").Value)
                                insManager.AddDataParameter("Erinnerung", dr.Cells("colErinnerung").Value)

                                ' These three values have no grid columns, so they are read from
                                ' the bound DataRowView.
                                insManager.AddDataParameter("objekttyp", drv.Item("objekttyp").ToString)
                                insManager.AddDataParameter("liegid", drv.Item("liegid").ToString)

                                ' A null freigegeben counts as False, and the flag is written as 1
                                ' or 0.
                                insManager.AddDataParameter("freigegeben", If(CBool(If(IsDBNull(drv.Item("freigegeben")), False, drv.Item("freigegeben"))), 1, 0))

                                insManager.PerformInsert()
                                ' UpdateItemsNumbers runs after each single insert, before the
                                ' next ticked row computes its numbers.
                                BLL.FMUmweltRechtsregisterLayer.UpdateItemsNumbers(CInt(cmbToDef.SelectedValue), m_ds)
                                success = True
                            Else
                                MsgBox("Eintrag bereits vorhanden. ", MsgBoxStyle.Information)
                            End If
                        Else
                            MsgBox("sql_kat" & sqlKat)
                            Utilites.Clipboard.SetText(sqlKat)
                        End If
                    End If
                Next

                ' The success message appears if at least one item was inserted, even when other
                ' rows were skipped as duplicates.
                If success = True Then
                    MsgBox("Import ist erfolgreich", MsgBoxStyle.Information)
                End If

            Else
                MsgBox("Bitte wählen Sie unterschiedliche Register aus.", MsgBoxStyle.Information)

            End If

        Catch ex As Exception
            MsgBox("Fehler beim Import der Daten." & vbNewLine & ex.Message)
            LogHandler.LogError(GetType(FZuweisung), "Fehler beim Import der Daten.", ex)
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbFromDef_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFromDef.SelectedIndexChanged
        ' Picking another source definition rebuilds the whole grid from that definition's groups
        ' and items.
        LoadDgZuweisung()
    End Sub
End Class
