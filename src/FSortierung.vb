''' <summary>
''' Shows the items of a single catalog in a grid, ordered by top group, sub group and sort number,
''' so their order and numbering can be edited and written back to t_umw_items. On load,
''' LoadStruktur builds fixed columns, LoadDaten queries the data and binds it, and
''' LoadIndividuelleTexte sets the captions. m_dt is the bound table that the grid edits. Speichern
''' reads row states from it, and every reload replaces it. The edit column opens FSortZuw for the
''' clicked item and then reloads, so the grid shows whatever that dialog changed.
''' </summary>
Public Class FSortierung

    ''' <summary>
    ''' Data source used for every query and update here; it is also handed on to FSortZuw.
    ''' </summary>
    Private m_ds As ISH.XMLStructure.TORTERIODataSource
    ''' <summary>
    ''' Catalog key that LoadDaten appends to its SQL to restrict the rows to one catalog.
    ''' </summary>
    Private m_RechtsregisterDefID As Integer
    Sub New(ByVal ds As ISH.XMLStructure.TORTERIODataSource, ByVal RechtsRegID As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        m_ds = ds
        m_RechtsregisterDefID = RechtsRegID

        ' Without this, binding m_dt would add a column for every field the query returns (Items.*
        ' included). Only the columns from LoadStruktur should appear.
        dgStammdaten.AutoGenerateColumns = False
    End Sub
    ''' <summary>
    ''' Each step catches its own errors, so a failure in one step still lets the later steps run.
    ''' LoadStruktur must come first because the grid columns have to exist before LoadDaten sets
    ''' the DataSource.
    ''' </summary>
    Private Sub FSortierung_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            LoadStruktur()
            LoadDaten()
            LoadIndividuelleTexte()

        Catch ex As Exception
            ISH.LogHandler.ShowError(GetType(FSortierung), "Fehler beim Laden", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Each column is bound to a query alias through its data property name, so renaming an alias
    ''' in LoadDaten requires the matching change here.
    ''' </summary>
    Private Sub LoadStruktur()
        Try
            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colItemID", "ID", "item_id", 10, 50, DataGridViewAutoSizeColumnsMode.None, True, False, "", DataGridViewContentAlignment.MiddleLeft, Nothing)

            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colOGrpID", "OGrpID", "ogroup_id", 10, 50, DataGridViewAutoSizeColumnsMode.None, True, False, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colOGrpName", "OGroup Name", "ogroup_name", 10, 100, DataGridViewAutoSizeColumnsMode.Fill, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colUGrpID", "UGrpID", "ugroup_id", 10, 50, DataGridViewAutoSizeColumnsMode.None, True, False, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colUGrpName", "UGroup Name", "ugroup_name", 10, 100, DataGridViewAutoSizeColumnsMode.Fill, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)

            ' Only this column and colItemNr pass False as the first flag; the other columns pass
            ' True. Speichern writes item_sortierung and item_nr back as sortierung and nr.
            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colItemSortierung", "Item Sortierung", "item_sortierung", 10, 50, DataGridViewAutoSizeColumnsMode.None, False, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colItemNr", "Item Nr", "item_nr", 10, 100, DataGridViewAutoSizeColumnsMode.None, False, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            ' The item's own group IDs (catalogoid and cataloguid) are validated as a pair in
            ' Speichern and written back with the row.
            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colItemOgroupID", "Item OgrpID", "item_OGroup_ID", 10, 50, DataGridViewAutoSizeColumnsMode.None, True, False, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colItemUgroupID", "Item UGrpID", "item_UGroup_ID", 10, 50, DataGridViewAutoSizeColumnsMode.None, True, False, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colItemParagraph", "Item Paragraph", "item_paragraph", 10, 100, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)


            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colItemRelevanteVerpflichtung", "Item Relevante Verpflichtung", "Item_RelevanteVerplichtungen", 10, 100, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colItemVerpflichtungWie", "Item Verpflichtung Wie", "item_VerpflichtungWie", 10, 100, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)

            ' The click handler reads colCatalogID and colItemID by name to open FSortZuw, so
            ' these column names must stay as they are.
            ISH.BLL.FMCommon.AddTextboxColumnToDG(dgStammdaten, "colCatalogID", "CatalogID", "Catalog_id", 10, 10, DataGridViewAutoSizeColumnsMode.None, True, False, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            ' The click handler reacts only to a column named colEdit.
            ISH.BLL.FMCommon.AddEditColumnToDG(dgStammdaten)
        Catch ex As Exception
            ISH.LogHandler.ShowError(GetType(FSortierung), "Fehler beim Laden der Struktur", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Bound table whose RowState values drive Speichern. LoadDaten replaces it with a new table
    ''' each time, which discards any edits that have not been saved.
    ''' </summary>
    Dim m_dt As DataTable

    ''' <summary>
    ''' Catalogs with BERID 100 are left joined to top groups (BERID 110), sub groups (BERID 120,
    ''' matched to their top group) and non-deleted items. An item appears only if its catalog ref,
    ''' top group and sub group all match.
    ''' </summary>
    Private Sub LoadDaten()
        Try

            Dim Sql As String = ""
            Sql &= "          SET ARITHABORT ON" & vbNewLine
            sql &= "          select  autoid as Catalog_ID," & vbNewLine
            sql &= "          [Name] as [Catalog_Name]," & vbNewLine
            sql &= "          ogroups.OGroup_ID,ogroups.OGroup_Name" & vbNewLine
            sql &= "         ,UGroups.UGroup_ID,UGroups.UGroup_Name" & vbNewLine
            sql &= "         ,Items.*" & vbNewLine
            sql &= "          from t_umw_definitionen as Catalogs" & vbNewLine
            sql &= "           --###########Gruppen###########" & vbNewLine
            sql &= "          left join" & vbNewLine
            sql &= "          (" & vbNewLine
            sql &= "          select AutoID as OGroup_ID," & vbNewLine
            sql &= "          catalogid as [OGroup_CatalogID]," & vbNewLine
            sql &= "          [NAMe] as [OGroup_Name]" & vbNewLine
            sql &= "          from t_umw_gruppen where berid=110  and (status is null or status <> 'del')" & vbNewLine
            sql &= "          ) as OGroups on OGroups.OGroup_CatalogId=Catalogs.AutoID" & vbNewLine
            sql &= "          --###########Untergruppen###########" & vbNewLine
            sql &= "          left join" & vbNewLine
            sql &= "          (" & vbNewLine
            sql &= "          select AutoID as UGroup_ID," & vbNewLine
            sql &= "          catalogid as [UGroup_Catalog_ID]," & vbNewLine
            sql &= "          ogrpid as [UGroup_OGroup_Id]," & vbNewLine
            sql &= "          [name] as [UGroup_Name]" & vbNewLine
            sql &= "          from t_umw_gruppen where BERID=120  and (status is null or status <> 'del')" & vbNewLine
            sql &= "          ) as UGroups on UGroups.UGroup_Catalog_ID=Catalogs.AutoID and UGroups.UGroup_OGroup_Id=OGroups.OGroup_ID" & vbNewLine
            sql &= "          --###########Items###########" & vbNewLine
            sql &= "          left join" & vbNewLine
            sql &= "          (" & vbNewLine
            sql &= "          SELECT AutoID as Item_ID, liegid as Item_IDT," & vbNewLine
            sql &= "          catalogid  as [Item_Catalog_ID]," & vbNewLine
            sql &= "          catalogoid as [Item_OGroup_ID]," & vbNewLine
            sql &= "          cataloguid as [Item_UGroup_ID]," & vbNewLine
            sql &= "          CatalogIDRef as [Item_Catalog_IDREF]," & vbNewLine
            sql &= "          nr as [Item_Nr]," & vbNewLine
            sql &= "          paragraph as [Item_Paragraph]," & vbNewLine
            sql &= "          relevanteVerpflichtung as [Item_RelevanteVerplichtungen]," & vbNewLine
            sql &= "          VerpflichtungWie as [Item_VerpflichtungWie]," & vbNewLine
            sql &= "          Item.Freigegeben as [Item_Freigegeben]," & vbNewLine
            sql &= "          Item.objekttyp as [Item_Objekttyp]," & vbNewLine
            sql &= "          Item.Sortierung as [Item_Sortierung]" & vbNewLine
            sql &= "          FROM T_umw_items as Item where   (status is null or status  <> 'del')" & vbNewLine
            sql &= "          ) as Items on Items.Item_Catalog_IDref=Catalogs.AutoID and Items.Item_OGroup_ID=OGroups.OGroup_ID and Items.Item_UGroup_ID=UGroups.UGroup_ID" & vbNewLine
            ' The text after -- is an SQL comment, so that condition plays no part in the query.
            sql &= "          where Catalogs.BERID=100 --and (Items.Item_IDT is null or LEN(items.item_idt)=0 )" & vbNewLine
            ' len(Item_Nr) > 0 is false for NULL, so catalog and group rows without a numbered
            ' item are dropped even though they come from left joins.
            sql &= "          and catalogs.AutoID=" & m_RechtsregisterDefID & " and len(Item_Nr) > 0" & vbNewLine
            ' The sort key removes spaces, prefixes five zeros and keeps the last five characters.
            ' For example, '3' becomes '00003' and '12' becomes '00012', so they sort numerically
            ' as text. '123456' becomes '23456'. A NULL sort value yields NULL.
            sql &= "order by OGroup_ID,UGroup_ID,right('00000'+ replace(item_Sortierung,' ','') ,5)"

            ' RunQuery returns a new table, and the grid is rebound to it on the next line.
            m_dt = m_ds.RunQuery(sql)

            dgStammdaten.DataSource = m_dt

        Catch ex As Exception
            ISH.LogHandler.ShowError(GetType(FSortierung), "Fehler beim Laden der Daten", ex)
        End Try
    End Sub
    Private Sub LoadIndividuelleTexte()
        Try
            ' The label and the window title use the same text, built around
            ' UwmMain.p_Rechtsregister.
            Me.Label1.Text = "Sortierung der " & UwmMain.p_Rechtsregister & "definition"
            Me.Text = "Sortierung der " & UwmMain.p_Rechtsregister & "definition"
        Catch ex As Exception
            ISH.LogHandler.ShowError(GetType(UwmMain), "Fehler beim Setzen der Texte " & ex.Message, ex)
        End Try
    End Sub
    Private Sub dgStammdaten_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgStammdaten.CellContentClick
        Try
            ' Clicks on header cells have a negative row or column index and are ignored.
            If e.RowIndex >= 0 AndAlso Not e.ColumnIndex < 0 Then
                If Me.dgStammdaten.Columns(e.ColumnIndex).Name = "colEdit" Then
                    ' CInt on a DBNull cell throws an exception, which the Catch below reports.
                    Dim frm As New FSortZuw(m_ds, CInt(Me.dgStammdaten.Rows(e.RowIndex).Cells("colCatalogID").Value), CInt(Me.dgStammdaten.Rows(e.RowIndex).Cells("colItemID").Value))
                    frm.StartPosition = FormStartPosition.CenterParent
                    frm.ShowDialog()
                    frm.Dispose()
                    ' Reloads after the dialog closes so its changes show; unsaved edits in the
                    ' grid are lost at this point.
                    LoadDaten()
                End If
            End If
        Catch ex As Exception
            ISH.LogHandler.ShowError(GetType(FSortierung), "Fehler", ex)
        End Try
    End Sub

    Private Sub dgStammdaten_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgStammdaten.CellValueChanged
        ' Any cell edit enables saving. The button is disabled again only after a successful save.
        cmdSave.Enabled = True
    End Sub
    ''' <summary>
    ''' Works in two passes. First every modified row is validated, then the rows are written, so
    ''' nothing is saved if any single row fails validation.
    ''' </summary>
    Private Sub Speichern()
        Try

            Dim canSpeichern As Boolean = True
            For Each r As DataRow In m_dt.Rows
                If r.RowState = DataRowState.Modified Then
                    ' Checks that a sub group (BERID 120) with autoid item_ugroup_id exists under
                    ' top group item_ogroup_id. For example, ogroup 5 with ugroup 17 passes only
                    ' if group 17 has ogrpid 5.
                    Dim sql As String = "select * from t_umw_gruppen where berid=120 and ogrpid=" & r("item_ogroup_id") & " and autoid=" & r("item_ugroup_id")
                    If m_ds.RunQuery(sql).Rows.Count > 0 Then
                    Else
                        ' The loop continues after a failure, so the user gets one message for
                        ' each mismatched row.
                        canSpeichern = False
                        MsgBox("Ugroup und Ogroup passen bei der ID:" & r("item_id") & " nicht zusammen", MsgBoxStyle.Information)
                    End If
                End If
            Next
            If canSpeichern Then
                For Each r As DataRow In m_dt.Rows
                    If r.RowState = DataRowState.Modified Then
                        ' One update per modified row, keyed by autoid = item_id.
                        Dim p As New ISH.BLL.InsertUpateManager(m_ds, "t_umw_items")
                        p.AddDataParameter("sortierung", r("item_sortierung").ToString)

                        p.AddDataParameter("nr", r("item_nr").ToString)

                        p.AddDataParameter("catalogoid", r("item_ogroup_id"))
                        p.AddDataParameter("cataloguid", r("item_ugroup_id"))
                        p.AddWhereParameter("autoid", r("item_id"))
                        p.PerformUpdate()
                    End If
                Next
                ' Resets every row to Unchanged so the rows are not treated as modified in the
                ' next pass.
                m_dt.AcceptChanges()
                MsgBox("Speichern erfolgreich", MsgBoxStyle.Information)
                cmdSave.Enabled = False
            End If
            ' Runs whether or not anything was saved. After a failed validation, this replaces
            ' m_dt, so the edits that were rejected disappear from the grid.
            LoadDaten()
        Catch ex As Exception
            ISH.LogHandler.ShowError(GetType(FSortierung), "Fehler beim Speichern", ex)
        End Try
    End Sub


    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Speichern()
    End Sub

    Private Sub cmdAbschliessen_Click(sender As Object, e As EventArgs) Handles cmdAbschliessen.Click

    End Sub
End Class
