' Shows the environmental register items of one catalog and lets the user mark which of them are
' assigned to the property id in m_rkvid. The constructor builds the grid columns and binds the
' catalog combo. The cascade catalog → upper group → lower group then drives LoadDaten, which
' queries the items and works out the chk column. Check edits wait in m_dt until cmdSave rewrites
' each changed row's comma-separated liegid. Release ("freigegeben") changes skip that path and
' are written to t_umw_items at once.
Imports TORTERIO
Imports TORTERIO.BLL
Imports TORTERIO.XMLStructure
Imports TORTERIO.Ramm
Imports TORTERIO.Ramm.RammUseCase.Umwelt
Imports TORTERIO.Ramm.RammUseCase.Rammpro

Imports DocServerLib

Public Class FZuwLieg

    Public Sub New(ds As TORTERIODataSource, ByVal RKVID As String, ByVal Objekttyp As String)
        ' This call is required by the designer.
        InitializeComponent()
        m_ds = ds
        m_rkvid = RKVID
        m_objekttyp = Objekttyp
        ' With auto-generation off, only the columns added in LoadStruktur show; query-only fields
        ' such as ItemID stay in the DataTable for the handlers to read.
        Me.dgZuw.AutoGenerateColumns = False
        ' Columns are created before any combo is bound, so a data load set off by binding the
        ' catalog combo finds the grid structure already in place.
        LoadStruktur()
        LoadComboCatalog()
        ' The lookup uses only the first six characters of m_rkvid; a shorter id is used whole.
        Me.lbLiegenschaft.Text = "Zuweisungen zur Liegenschaft: " + FMLiegenschaftsLayer.GetLiegDaten(m_ds, Strings.Left(m_rkvid, 6), True, False) + "(" + m_rkvid + ")"
    End Sub

#Region "private"
    Private m_ds As TORTERIODataSource
    ''' <summary>
    ''' Property id being edited. A six-character id is matched only exactly in LoadDaten; a longer
    ''' id also matches a six-character entry equal to its first six characters.
    ''' </summary>
    Private m_rkvid As String = ""
    Private m_objekttyp As String = ""
    ''' <summary>
    ''' Result of the last LoadDaten, bound to the grid. cmdSave walks its Modified rows, so it must
    ''' not be replaced between a user edit and saving.
    ''' </summary>
    Private m_dt As DataTable

#End Region

#Region "Database"

    Private Sub LoadComboCatalog()
        Try

            Dim dt As Data.DataTable
            dt = FMUmweltRechtsregisterLayer.SelectRechtsregisterRef(m_ds)
            ' DisplayMember and ValueMember are set before DataSource, so SelectedValue is already
            ' an autoid when selection events fire during binding.
            Me.cmbRechtsregisterdef.DisplayMember = "name"
            Me.cmbRechtsregisterdef.ValueMember = "autoid"
            Me.cmbRechtsregisterdef.DataSource = dt

        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuwLieg), "Fehler beim Laden der Rechtsregisterdefinitionen " & ex.Message, ex)
        End Try
    End Sub


    Private Sub LoadComboOgrp()
        Try
            Dim dt As Data.DataTable
            dt = FMUmweltRechtsregisterLayer.SelectOGroups(CInt(Me.cmbRechtsregisterdef.SelectedValue), "", False, m_ds, False, 0)
            ' A leading "Bitte wählen" row is added to the upper groups. LoadDaten drops the group
            ' filter when the selected value is -1 or Nothing.
            FMCommon.InsertLeerzeileToDatatable(dt, "idn", "description", "Bitte wählen")
            Me.cmbOgrp.ValueMember = "idn"
            Me.cmbOgrp.DisplayMember = "description"
            Me.cmbOgrp.DataSource = dt
        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuwLieg), "Fehler beim Laden der Obergruppen " & ex.Message, ex)
        End Try

    End Sub

    Private Sub LoadComboUgrp()
        Try
            Dim dt As Data.DataTable
            ' Lower groups depend on both the selected catalog and the selected upper group, so
            ' both combos must hold values convertible by CInt.
            dt = FMUmweltRechtsregisterLayer.SelectUGroups(CInt(Me.cmbRechtsregisterdef.SelectedValue), CInt(Me.cmbOgrp.SelectedValue), "", False, m_ds, False)
            FMCommon.InsertLeerzeileToDatatable(dt, "autoid", "description", "Bitte wählen")
            Me.cmbUgrp.ValueMember = "autoid"
            Me.cmbUgrp.DisplayMember = "description"
            Me.cmbUgrp.DataSource = dt
        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuwLieg), "Fehler beim Laden der Untergruppen " & ex.Message, ex)
        End Try

    End Sub

    Private Sub LoadDaten()
        Dim sql As String
        Try
            ' The column alias chk is later written as row("CHK"); DataTable column lookup ignores
            ' case, so both refer to the same column. chk and infoobjekttyp start at 0 and are
            ' filled in client-side below.
            sql = "select def.name as catalogname,ogrp.name as Ogrpname ,ugrp.name as Ugrpname,item.Paragraph,item.RelevanteVerpflichtung,0 as chk, " & vbNewLine
            sql &= "ogrp.autoid as OgrpID,ugrp.autoid as UgrpID,item.autoid as ItemID,item.liegid,item.objekttyp,item.freigegeben,0 as infoobjekttyp,nr as itemnr,item.sortierung as itemsortierung" & vbNewLine
            sql &= "from t_umw_items item" & vbNewLine
            sql &= "left join T_UMW_DEFINITIONEN def on item.CatalogIDref = def.AutoID and (def.status is null or def.status <> 'del') " & vbNewLine
            sql &= "left join T_UMW_GRUPPEN Ogrp on Ogrp.AutoID = item.CatalogOID and (ogrp.status is null or ogrp.status <> 'del') " & vbNewLine
            sql &= "left join T_UMW_GRUPPEN Ugrp on ugrp.AutoID = item.CatalogUID and (ugrp.status is null or ugrp.status <> 'del') " & vbNewLine
            ' Only items of one fixed berid and of the selected catalog are read. Items,
            ' definitions and groups with status 'del' are excluded.
            sql &= " where  item.berid =" & 130 & " And item.catalogidref = " & Me.cmbRechtsregisterdef.SelectedValue & vbNewLine

            sql &= " and  (item.status is null or item.status <> 'del')"

            If Not cmbOgrp.SelectedValue Is Nothing Then
                If cmbOgrp.SelectedValue <> -1 Then
                    sql &= "and item.catalogOid=" & cmbOgrp.SelectedValue & vbNewLine
                End If
            End If
            If Not Me.cmbUgrp.SelectedValue Is Nothing Then
                If Me.cmbUgrp.SelectedValue <> -1 Then
                    sql &= "and item.catalogUid=" & Me.cmbUgrp.SelectedValue & vbNewLine
                End If
            End If
            sql &= "order by def.name,ogrp.name,ugrp.name,convert(float,item.sortierung)" & vbNewLine
            m_dt = m_ds.RunQuery(sql)
            ' Works out chk per row from the comma-separated liegid list, which is split without
            ' trimming, so " 123456" does not equal "123456".
            For Each row As DataRow In m_dt.Rows
                ' Exact property id: an item is checked only when one liegid entry equals m_rkvid.
                If m_rkvid.Length = 6 Then
                    Dim ischeckt As Boolean = False
                    Dim liegs() As String = row("liegid").ToString.Split(",")
                    For Each strLieg As String In liegs
                        If strLieg = m_rkvid Then
                            row("CHK") = 1
                            ischeckt = True
                        End If
                    Next
                    'Info nur bei Startobjekttyp = Objekttyp des alle Liegenschaften verknüpften Eintrag, weil Info immer als Info und nicht als zugewiesene Liegenschaft gezählt wird.
                    If Not ischeckt AndAlso Not IsDBNull(row("objekttyp")) AndAlso row("objekttyp").ToString <> String.Empty AndAlso row("objekttyp").ToString.Contains(m_objekttyp) AndAlso m_objekttyp <> String.Empty Then
                        row("CHK") = 1
                        row("infoobjekttyp") = 1
                    End If
                Else
                    ' Longer id, e.g. m_rkvid "1234567890" and liegid "123456,999999": no exact
                    ' match, but "123456" has six characters and equals Left(m_rkvid, 6), so chk
                    ' becomes 1.
                    Dim ischeckt As Boolean = False
                    Dim liegs() As String = row("liegid").ToString.Split(",")
                    For Each strLieg As String In liegs
                        If strLieg = m_rkvid Then
                            row("CHK") = 1
                            ischeckt = True
                        End If
                        If Not ischeckt Then
                            If strLieg.Length = 6 Then
                                If strLieg = Strings.Left(m_rkvid, 6) Then
                                    ' A parent-prefix match leaves ischeckt False, so the
                                    ' objekttyp rule below can still run for the same row and also
                                    ' set infoobjekttyp.
                                    row("CHK") = 1
                                End If
                            End If
                        End If
                    Next
                    'Info nur bei Startobjekttyp = Objekttyp des alle Liegenschaften verknüpften Eintrag, weil Info immer als Info und nicht als zugewiesene Liegenschaft gezählt wird.
                    If Not ischeckt AndAlso Not IsDBNull(row("objekttyp")) AndAlso row("objekttyp").ToString <> String.Empty AndAlso row("objekttyp").ToString.Contains(m_objekttyp) AndAlso m_objekttyp <> String.Empty Then
                        row("CHK") = 1
                        row("infoobjekttyp") = 1
                    End If
                End If
            Next
            ' Accepting the computed chk values leaves every row Unchanged. Only later user edits
            ' make rows Modified and visible to cmdSave.
            m_dt.AcceptChanges()
            Me.dgZuw.DataSource = m_dt

        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuwLieg), " " & ex.Message, ex)
        End Try
    End Sub

#End Region

#Region "Struktur"


#End Region

    Private Sub LoadStruktur()
        Try

            ' The DataPropertyName values must match the query aliases. The handlers find these
            ' columns by the names given here (colCHK, colFreigegeben, colObjektzuw).
            FMCommon.AddCheckboxColumnToDG(Me.dgZuw, "colCHK", "", "chk", 25, DataGridViewAutoSizeColumnsMode.None, False, True, False)
            FMCommon.AddTextboxColumnToDG(Me.dgZuw, "colCatalog", "Catalog", "catalogname", 10, 120, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(Me.dgZuw, "colOgrpID", "Obergruppe", "Ogrpname", 10, 120, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(Me.dgZuw, "colUgrpID", "Untergruppe", "Ugrpname", 10, 120, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(Me.dgZuw, "colItemNr", "Sort", "itemsortierung", 10, 30, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(Me.dgZuw, "colParagraph", "Paragraph", "paragraph", 10, 100, DataGridViewAutoSizeColumnsMode.Fill, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(Me.dgZuw, "colRelevanteVerpflichtung", "Relevante Verpflichtung", "RelevanteVerpflichtung", 10, 100, DataGridViewAutoSizeColumnsMode.Fill, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)

            FMCommon.AddCheckboxColumnToDG(Me.dgZuw, "colFreigegeben", "F", "freigegeben", 25, DataGridViewAutoSizeColumnsMode.None, False, True, False)

            FMCommon.AddTextboxColumnToDG(Me.dgZuw, "colliegid", "Liegid", "liegid", 10, 100, DataGridViewAutoSizeColumnsMode.Fill, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(Me.dgZuw, "colObjekttyp", "Objekttyp", "objekttyp", 10, 100, DataGridViewAutoSizeColumnsMode.Fill, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            ' infoobjekttyp is carried as a column so the flag stays in the bound row for cmdSave
            ' to test.
            FMCommon.AddTextboxColumnToDG(Me.dgZuw, "colInfoObjekttyp", "InfoObjekttyp", "infoobjekttyp", 10, 10, DataGridViewAutoSizeColumnsMode.None, True, False, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddImageColumnToDG(Me.dgZuw, "colObjektzuw", My.Resources.ico_Edit, 25, Nothing)
        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuwLieg), " " & ex.Message, ex)
        End Try

    End Sub


#Region "Events"

    Private Sub dgZuw_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgZuw.CellClick
        Try
            ' Header clicks come with index -1 and are ignored.
            If e.ColumnIndex < 0 OrElse e.RowIndex < 0 Then
                Exit Sub
            End If
            If dgZuw.Columns(e.ColumnIndex).Name = "colCHK" Then
                cmdSave.Enabled = True
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuwLieg), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    Private Sub dgZuw_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgZuw.CellContentClick
        Try
            If e.ColumnIndex < 0 OrElse e.RowIndex < 0 Then
                Exit Sub
            End If
            Dim rv As DataRowView = DirectCast(dgZuw.Rows(e.RowIndex).DataBoundItem, DataRowView)
            If dgZuw.Columns(e.ColumnIndex).Name = "colFreigegeben" Then
                Dim isset As Integer = 0
                ' EditedFormattedValue is read because the checkbox value is not yet committed to
                ' the cell when CellContentClick fires; it gives the state the user just clicked
                ' to.
                If dgZuw.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue = True Then
                    isset = 1
                End If
                ' The release flag is stored immediately, independent of cmdSave.
                Dim sql As String = "update t_umw_items set freigegeben = " & isset & " where autoid =" & rv("itemid")
                m_ds.ExcecuteNonQuery(sql)
            ElseIf dgZuw.Columns(e.ColumnIndex).Name = "colObjektzuw" Then
                ' Edits the object-type link of one item in a modal dialog. The reload afterwards
                ' refreshes objekttyp and therefore the info flags.
                Dim frm As New FZuwLiegObjekttyp(m_ds, CInt(rv("itemid")))
                frm.StartPosition = FormStartPosition.CenterParent
                frm.ShowDialog()
                frm.Dispose()
                LoadDaten()
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuwLieg), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmbRechtsregisterdef_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbRechtsregisterdef.SelectedIndexChanged
        ' Data is loaded for the new catalog before its upper groups are rebound; rebinding
        ' cmbOgrp then runs its own handler, which reloads lower groups and data.
        LoadDaten()
        LoadComboOgrp()
    End Sub

    Private Sub cmbOgrp_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbOgrp.SelectedIndexChanged
        ' Lower groups are rebuilt before loading so the lower-group filter belongs to the newly
        ' chosen upper group.
        LoadComboUgrp()
        LoadDaten()
    End Sub

    Private Sub cmbUgrp_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbUgrp.SelectedIndexChanged
        LoadDaten()
    End Sub

    Private Sub cmdExit_Click(sender As System.Object, e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        Try
            ' Only rows the user changed since the last AcceptChanges are written. Each write is
            ' logged through InsertLogSQL before it runs.
            For Each row As DataRow In m_dt.Rows
                If row.RowState = DataRowState.Modified Then
                    ' A row checked only through the objekttyp rule cannot be saved. The handler
                    ' reloads m_dt, dropping every pending edit, but rows already processed
                    ' earlier in this loop stay written.
                    If row("infoobjekttyp") = 0 Then
                        If IsDBNull(row("chk")) OrElse row("chk") = False Then 'entfernen
                            Dim liegs() As String = row("liegid").ToString.Split(",")
                            Dim newliegid As String = ""
                            ' Removal keeps every entry except exact matches of m_rkvid. For
                            ' example, "111111,222222,333333" without "222222" becomes
                            ' "111111,333333". An entry checked only through its six-character
                            ' prefix is not removed.
                            For Each strLieg As String In liegs

                                If strLieg = m_rkvid Then
                                Else
                                    newliegid &= strLieg & ","
                                End If
                            Next
                            ' Single quotes are doubled so the list can sit inside the SQL string
                            ' literal.
                            Dim sql As String = "update t_umw_items set liegid='" & newliegid.TrimEnd(",").Replace("'", "''") & "' where autoid=" & row("itemid")
                            FMUmweltLayer.InsertLogSQL(m_ds, "Umweltmanagement", "", "Speichern Liegzuw", sql)
                            m_ds.ExcecuteNonQuery(sql)
                            ' The in-memory row is updated to match the stored list, so later
                            ' saves build on the new value without reloading.
                            row("liegid") = newliegid.TrimEnd(",")
                        Else 'Zuweisen
                            ' Assignment appends m_rkvid only when it is not already one of the
                            ' entries, so saving twice does not duplicate it.
                            If CBool(row("chk")) = True AndAlso Not row("liegid").ToString.Split(",").Contains(m_rkvid) Then
                                Dim newliegid As String = ""
                                If row("liegid").ToString = String.Empty Then
                                    newliegid = m_rkvid
                                Else
                                    ' The existing list is kept as it is, e.g. "111111" plus
                                    ' "222222" gives "111111,222222".
                                    newliegid = row("liegid") & "," & m_rkvid
                                End If
                                Dim sql As String = "update t_umw_items set liegid='" & newliegid.Replace("'", "''") & "' where autoid=" & row("itemid")
                                FMUmweltLayer.InsertLogSQL(m_ds, "Umweltmanagement", "", "Speichern Liegzuw", sql)
                                m_ds.ExcecuteNonQuery(sql)
                                row("liegid") = newliegid
                            End If
                        End If
                    Else
                        MsgBox("Daten können nicht gespeichert werden." & vbNewLine & "Daten wurden vom Objekttyp gesetzt", MsgBoxStyle.Information)
                        LoadDaten()
                        Exit Sub
                    End If

                End If
            Next
            ' After a full pass all rows become Unchanged, so the same edits are not written again
            ' and saving stays disabled until the next change.
            m_dt.AcceptChanges()
            cmdSave.Enabled = False

        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuwLieg), "Fehler beim Speichern " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmnAlle_Click(sender As Object, e As EventArgs) Handles cmnAlle.Click
        For Each Row As DataGridViewRow In dgZuw.Rows
            ' The grid cell is set rather than the DataRow, so the change travels through the
            ' binding into m_dt and reaches cmdSave like a manual click.
            Row.Cells("colCHK").Value = 1
            cmdSave.Enabled = True
        Next
    End Sub

    Private Sub cmnKeine_Click(sender As Object, e As EventArgs) Handles cmnKeine.Click
        For Each Row As DataGridViewRow In dgZuw.Rows
            Row.Cells("colCHK").Value = 0
            cmdSave.Enabled = True
        Next
    End Sub

    Private Sub cmnUmkehr_Click(sender As Object, e As EventArgs) Handles cmnUmkehr.Click
        For Each Row As DataGridViewRow In dgZuw.Rows
            ' Inverts each row's current check state; info rows shown checked are unchecked too.
            Row.Cells("colCHK").Value = Not CBool(Row.Cells("colCHK").Value)
            cmdSave.Enabled = True
        Next
    End Sub

    Private Sub cmsFAlle_Click(sender As Object, e As EventArgs) Handles cmsFAlle.Click
        For Each Row As DataGridViewRow In dgZuw.Rows
            Dim rv As DataRowView = DirectCast(Row.DataBoundItem, DataRowView)
            ' The release flag goes straight to the database per item, like the single-cell
            ' toggle, while the grid cell is set only for display.
            SetFreigegeben(m_ds, CInt(rv("itemID")), 1)
            Row.Cells("colFreigegeben").Value = 1
            cmdSave.Enabled = True
        Next
    End Sub

    Private Sub cmsFKeine_Click(sender As Object, e As EventArgs) Handles cmsFKeine.Click
        For Each Row As DataGridViewRow In dgZuw.Rows
            Dim rv As DataRowView = DirectCast(Row.DataBoundItem, DataRowView)
            SetFreigegeben(m_ds, CInt(rv("itemID")), 0)
            Row.Cells("colFreigegeben").Value = 0
            cmdSave.Enabled = True
        Next
    End Sub

    Private Sub cmsFUmkehr_Click(sender As Object, e As EventArgs) Handles cmsFUmkehr.Click
        For Each Row As DataGridViewRow In dgZuw.Rows
            Dim rv As DataRowView = DirectCast(Row.DataBoundItem, DataRowView)

            ' The stored value is the inverse of the cell's current state, and the cell is flipped
            ' afterwards, so database and grid end in the same state.
            If CBool(Row.Cells("colFreigegeben").Value) Then
                SetFreigegeben(m_ds, CInt(rv("itemID")), 0)
            Else
                SetFreigegeben(m_ds, CInt(rv("itemID")), 1)
            End If
            Row.Cells("colFreigegeben").Value = Not CBool(Row.Cells("colFreigegeben").Value)
            cmdSave.Enabled = True
        Next
    End Sub

#End Region


    ''' <summary>
    ''' Writes the release flag of one item. On failure it shows the error and returns False; the
    ''' toggle handlers ignore the result and still update the cell.
    ''' </summary>
    Private Function SetFreigegeben(ByVal ds As TORTERIODataSource, ItemsAutoID As Integer, isset As Integer) As Boolean
        Try

            Dim strsql As String
            strsql = "update t_umw_items set freigegeben = " & isset & " where autoid =" & ItemsAutoID
            ds.ExcecuteNonQuery(strsql)
            Return True
        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuwLieg), "Fehler beim Zuweisen " & vbNewLine & ex.Message, ex)
            Return False
        End Try
    End Function


End Class
