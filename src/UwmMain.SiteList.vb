' Lists sites from the shared table m_ObjList in the grid dgInv, filters them as the user types,
' and lets the user mark, cut and restore rows. Clicking certain cells either opens a ucCatalogs
' control in place of the list (panMain shows it while panList is hidden) or opens a separate
' FZuwLieg window. SubControlClosed reverses this and reloads the data only when the catalog
' reports changes. The filter box shows placeholder text from My.Resources.strFilterBox, and
' FillList treats that text as an empty filter. A separate button runs a one-off database
' conversion inside a single transaction.
Imports TORTERIO.LogHandler
Imports TORTERIO.MultiMandantSupport
Imports TORTERIO.XMLStructure
Imports TORTERIO.XMLStructure.XMLDocument
Imports TORTERIO.PlugInLib
Imports TORTERIO.TORTERIO2DEngine.TORTERIODocuments
Imports TORTERIO.RKVView.CommonUIControls

Partial Public Class UwmMain
    Private Shared m_PManager As PlugInManager
    Friend Shared ReadOnly Property PManager As PlugInManager
        Get
            Return m_PManager
        End Get
    End Property

    ''' <summary>
    ''' Builds a DataView row filter by OR-ing one condition per column. String columns get Like
    ''' '*text*' (or equality when CompareLike is False). Other columns get equality only when the
    ''' text is numeric, with a comma turned into a dot because DataView expressions use a decimal
    ''' point. Example: "12,5" over a String column name and an Int32 column anz gives "name Like
    ''' '*12,5*' OR anz =12.5 OR " before trimming. An empty filter or the placeholder text shows
    ''' the whole table.
    ''' </summary>
    Private Sub FillList(Optional Filter As String = "", Optional CompareLike As Boolean = True)
        If Filter <> String.Empty AndAlso Filter <> My.Resources.strFilterBox Then
            Dim strFilter As String = ""
            For Each col As DataColumn In m_ObjList.Columns
                If col.DataType.FullName = GetType(String).FullName Then
                    If CompareLike Then
                        ' Doubling single quotes keeps a quote typed by the user from ending the
                        ' string literal inside the expression.
                        strFilter = strFilter & col.ColumnName & " Like '*" & Filter.Replace("'", "''") & "*' OR "
                    Else
                        strFilter = strFilter & col.ColumnName & " ='" & Filter.Replace("'", "''") & "' OR "
                    End If
                Else
                    ' Non-numeric text adds nothing for non-string columns, so if no column is a
                    ' string, strFilter stays empty and the label reports that nothing was found.
                    If IsNumeric(Filter) Then
                        strFilter = strFilter & col.ColumnName & " =" & Filter.Replace(",", ".") & " OR "
                    End If
                End If
            Next
            If strFilter <> String.Empty AndAlso m_ObjList IsNot Nothing Then
                ' Cuts the trailing "OR " (three characters) and leaves one trailing space, which
                ' the expression parser ignores.
                strFilter = strFilter.Substring(0, strFilter.Length - 3)
                ' Filtering on CurrentRows hides rows that are marked Deleted, so rows cut through
                ' the grid stay out of the filtered view.
                Dim dv As New DataView(m_ObjList, strFilter, "", DataViewRowState.CurrentRows)
                Tools.DataGridViewServiceProvider.Fill(dgInv, dv)
                lblFilter.Text = "Anzahl: " & dv.Count
            Else
                lblFilter.Text = "keine Daten gefunden!"
            End If
        Else
            Tools.DataGridViewServiceProvider.Fill(dgInv, m_ObjList)
            lblFilter.Text = "Anzahl: " & m_ObjList.Rows.Count
        End If
    End Sub

    Private Sub PublishInfo(dt As DataTable)
    End Sub

    ''' <summary>
    ''' Header cells (index -1) are ignored. colAnz and colRefRegister open the catalog view for the
    ''' row's RKV_ID and standort, embedded in place of the list until it closes. colZuw opens
    ''' FZuwLieg as a separate, non-modal window for the row's rkv_id and objekttyp.
    ''' </summary>
    Private Sub dgInv_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgInv.CellContentClick
        If e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 Then
            If e.ColumnIndex = colAnz.Index OrElse e.ColumnIndex = colRefRegister.Index Then
                Dim drv As DataRowView = CType(dgInv.Rows(e.RowIndex).DataBoundItem, DataRowView)
                ' CStr needs RKV_ID and standort to hold values; a DBNull in either column throws
                ' here, whereas the colZuw branch uses ToString, which turns DBNull into an empty
                ' string.
                Dim uc As New ucCatalogs(m_datasource, CStr(drv("RKV_ID")), False, CStr(drv("standort")))
                panMain.Controls.Add(uc)
                uc.Dock = DockStyle.Fill
                panList.Visible = False
                ' SubControlClosed relies on this handler to restore the list, and it removes the
                ' handler again when the control closes.
                AddHandler uc.Close, AddressOf SubControlClosed
            ElseIf e.ColumnIndex = colZuw.Index Then
                Dim drvZuw As DataRowView = CType(dgInv.Rows(e.RowIndex).DataBoundItem, DataRowView)
                Dim fr As New FZuwLieg(m_datasource, drvZuw("rkv_id").ToString, drvZuw("objekttyp").ToString)
                fr.StartPosition = FormStartPosition.CenterParent
                fr.Show()
            End If
        End If
    End Sub

    Private Sub dgInv_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgInv.RowHeaderMouseClick
    End Sub

    Private Sub dgInv_SelectionChanged(sender As Object, e As EventArgs) Handles dgInv.SelectionChanged
    End Sub

    ''' <summary>
    ''' Both places that open ucCatalogs share this handler. It reloads and refilters only when the
    ''' control reports Dirty, so closing an unchanged catalog keeps the current grid and filter as
    ''' they are.
    ''' </summary>
    Private Sub SubControlClosed(sender As Object, e As EventArgs)
        Dim uc As ucCatalogs = CType(sender, ucCatalogs)
        If uc.Dirty Then
            LoadData()
            ' If the box holds the placeholder text, FillList treats it as no filter and shows
            ' every row.
            FillList(txtFilter.Text, True)
        End If
        panList.Visible = True
        ' Removing the control ends its display here; the handler added when it was opened is
        ' removed and the control disposed.
        panMain.Controls.Remove(CType(sender, Control))
        RemoveHandler uc.Close, AddressOf SubControlClosed
        uc.Dispose()
    End Sub

    Private Sub mnuSelectAll_Click(sender As Object, e As EventArgs) Handles mnuSelectAll.Click
        SelectRows(1)
    End Sub

    Private Sub mnuDeselectAll_Click(sender As Object, e As EventArgs) Handles mnuDeselectAll.Click
        SelectRows(0)
    End Sub

    Private Sub mnuInvert_Click(sender As Object, e As EventArgs) Handles mnuInvert.Click
        SelectRows(2)
    End Sub

    ''' <summary>
    ''' Mode 0 clears, 1 sets and 2 inverts the colSelected cell of every grid row. When inverting,
    ''' a cell equal to 0 becomes 1 and any other value becomes 0.
    ''' </summary>
    Private Sub SelectRows(Selected As Integer)
        For Each row As DataGridViewRow In dgInv.Rows
            If Selected = 0 Then
                row.Cells("colSelected").Value = False
            ElseIf Selected = 1 Then
                row.Cells("colSelected").Value = True
            ElseIf Selected = 2 Then
                If row.Cells("colSelected").Value = 0 Then
                    row.Cells("colSelected").Value = 1
                Else
                    row.Cells("colSelected").Value = 0
                End If
            End If
        Next
        ' Only rows that are not marked Deleted are accepted, so that mnuUncutLines_Click can
        ' still restore cut rows.
        For Each dr As DataRow In m_ObjList.Rows
            If dr.RowState <> DataRowState.Deleted Then dr.AcceptChanges()
        Next
    End Sub

    ''' <summary>
    ''' Filtering runs on every keystroke. When txtFilter_Leave writes the placeholder, TextChanged
    ''' also fires, but it is skipped here so the placeholder is never used as a search term.
    ''' </summary>
    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        If txtFilter.Text <> My.Resources.strFilterBox Then
            txtFilter.ForeColor = Color.Black
            FillList(txtFilter.Text, True)
        End If
    End Sub

    ''' <summary>
    ''' Clearing the placeholder raises TextChanged with an empty string, which refills the grid
    ''' with all rows before the user types.
    ''' </summary>
    Private Sub txtFilter_Enter(sender As Object, e As EventArgs) Handles txtFilter.Enter
        If txtFilter.Text = My.Resources.strFilterBox Then
            txtFilter.ForeColor = Color.Gray
            txtFilter.SelectionStart = 1
            txtFilter.SelectionLength = 0
            txtFilter.Text = ""
        Else
            ' IIf returns Object, so the chosen Color is converted late when it is assigned to
            ' ForeColor.
            txtFilter.ForeColor = IIf(txtFilter.Text.Length > 0, Color.Black, Color.Gray)
        End If
    End Sub

    ''' <summary>
    ''' Puts the placeholder back only when the box is empty, so a typed filter stays visible and
    ''' applied after focus leaves.
    ''' </summary>
    Private Sub txtFilter_Leave(sender As Object, e As EventArgs) Handles txtFilter.Leave
        txtFilter.ForeColor = Color.Gray
        txtFilter.BackColor = Color.White
        If txtFilter.Text.Length = 0 Then txtFilter.Text = My.Resources.strFilterBox
    End Sub

    ''' <summary>
    ''' Reloads from the data source before filtering, so rows changed elsewhere show up under the
    ''' current filter text.
    ''' </summary>
    Private Sub picFilter_Click(sender As Object, e As EventArgs) Handles picFilter.Click
        LoadData()
        FillList(txtFilter.Text, True)
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs)
        PlugInManager.ShowHelp(Me, "ms-its:hilfesystem.chm::/Umweltmanagement.chm::/Umweltmanagement.htm#UmweltUeberschrift")
    End Sub
#Region "public functions"

    Public Overrides Sub GraphDocChanged(GraphDoc As TORTERIOGDocument)
    End Sub

    Public Overrides Sub InitializeContainerForm()
    End Sub

    ''' <summary>
    ''' With no Return statement the function yields Boolean's default value, False.
    ''' </summary>
    Public Overrides Function InitializePlugIn(GraphDoc As TORTERIOGDocument, CurrXMLDoc As XMLDoc) As Boolean
    End Function

    ''' <summary>
    ''' Reports that shutdown may proceed, without doing any cleanup in this class.
    ''' </summary>
    Public Overrides Function ShutDownPlugIn() As Boolean
        Return True
    End Function

    Public Overrides Sub XMLDocChanged(CurrXMLDoc As XMLDoc)
    End Sub


#End Region

    ''' <summary>
    ''' Toggles the colSelected cell between 1 and 0 on a plain click. The header row (RowIndex -1)
    ''' is skipped.
    ''' </summary>
    Private Sub dgInv_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgInv.CellClick
        If e.ColumnIndex = colSelected.Index Then
            If e.RowIndex >= 0 Then
                If dgInv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 1 Then
                    dgInv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 0
                Else
                    dgInv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = 1
                End If
                ' The change is committed at once, so toggling a row does not leave it marked as
                ' modified. Rows marked Deleted stay so for mnuUncutLines_Click.
                For Each dr As DataRow In m_ObjList.Rows
                    If dr.RowState <> DataRowState.Deleted Then dr.AcceptChanges()
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Cuts every row above the first selected row, so that the selected row becomes the top row.
    ''' The loop runs backwards so that RemoveAt does not shift rows that have not been checked yet.
    ''' Example: with 10 rows and row 3 selected, rows 2, 1 and 0 are removed and 7 remain.
    ''' mnuUncutLines_Click brings the cut rows back.
    ''' </summary>
    Private Sub mnuFirstLine_Click(sender As Object, e As EventArgs)
        If dgInv.SelectedRows.Count > 0 Then  'Gibt es überhaupt zu sehende Datensätze?
            Dim intSelectedIndex = dgInv.SelectedRows(0).Index
            For i As Integer = dgInv.Rows.Count - 1 To 0 Step -1
                If dgInv.Rows(i).Index < intSelectedIndex Then
                    dgInv.Rows.RemoveAt(i)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mirrors mnuFirstLine_Click: every row below the first selected row is removed, so the
    ''' selected row becomes the last one.
    ''' </summary>
    Private Sub mnuLastLine_Click(sender As Object, e As EventArgs)
        If dgInv.SelectedRows.Count > 0 Then  'Gibt es überhaupt zu sehende Datensätze?
            Dim intSelectedIndex = dgInv.SelectedRows(0).Index
            For i As Integer = dgInv.Rows.Count - 1 To 0 Step -1
                If dgInv.Rows(i).Index > intSelectedIndex Then
                    dgInv.Rows.RemoveAt(i)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' RejectChanges returns each Deleted row to its last accepted state. The AcceptChanges on the
    ''' table then commits this, so the rows count as unchanged and show up again in the CurrentRows
    ''' view.
    ''' </summary>
    Private Sub mnuUncutLines_Click(sender As Object, e As EventArgs)
        For Each dr As DataRow In m_ObjList.Rows
            If dr.RowState = DataRowState.Deleted Then
                dr.RejectChanges()
            End If
        Next
        m_ObjList.AcceptChanges()
    End Sub

    Private Sub cmdRechtsregister_Click(sender As Object, e As EventArgs) Handles cmdRechtsregister.Click
        Try
            ' Opens the catalog view with an empty id and standort and the third argument set to
            ' True. It shares the same closing path as the grid-cell variant. Any exception here
            ' is caught without a message.
            Dim uc As New ucCatalogs(m_datasource, "", True, "")
            panMain.Controls.Add(uc)
            uc.Dock = DockStyle.Fill
            panList.Visible = False
            AddHandler uc.Close, AddressOf SubControlClosed

        Catch ex As Exception

        End Try
    End Sub

    Private Sub chkAnzeige_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnzeige.CheckedChanged
        ' LoadData needs m_datasource, so until one is set, changing the checkbox changes only the
        ' box.
        If m_datasource Is Nothing = False Then
            LoadData()
        End If
    End Sub

    Private Sub cmdImport_Click(sender As Object, e As EventArgs) Handles cmdImport.Click
    End Sub

    ''' <summary>
    ''' Rewrites stored references from the old sortierung numbers to autoid values across
    ''' t_umw_items, t_umw_gruppen and t_umw_definitionen. It also maps catalog ids 1 to 5 to 70,
    ''' 71, 72, 225 and 226, and the register catalogs 1, 6, 7 and 8 to 76, 77, 78 and 222. On
    ''' success the transaction is committed and a short message is shown; on any exception
    ''' everything is rolled back and the error text is shown.
    ''' </summary>
    Private Sub cmdCopyJahr_Click(sender As Object, e As EventArgs) Handles cmdCopyJahr.Click
        Try
            ' One-off conversion: the updates run in a fixed order because each lookup still
            ' matches on the old numbering (sortierung keys, catalog ids 1 to 5) before a later
            ' step overwrites it. An empty lookup result makes Rows(0) throw, which stops the run;
            ' the transaction then undoes the updates already executed. Each loop writes its new
            ' keys negated, so that a later iteration whose old key equals an autoid already
            ' written does not match the row again; the sign is turned back after the loop.
            m_datasource.BeginTransaction()
            Dim sqlStr As String = "select * from t_umw_definitionen where berid=200"
            Dim siStr As String = "select * from t_umw_items where berid=130 order by autoid desc"
            Dim SI2 As DataTable = m_datasource.RunQuery(siStr) 'Maßnahmengruppen
            ' For each berid 130 item, the newest berid 120 group in the same catalog with a
            ' matching ogrpid and sortierung supplies the new catalogUid. Example: an item with
            ' catalogid 2, catalogoid 4 and catalogUid 7, matched to a group with autoid 815 and
            ' sortierung 7, becomes -815 and then 815 after the sign is turned back.
            For Each SR As DataRow In SI2.Rows
                sqlStr = "select * from t_umw_gruppen where berid=120 and catalogid=" & SR("catalogid") & " and ogrpid=" & SR("catalogoid") & " and sortierung=" & SR("catalogUid") & " order by autoid desc"
                Dim SG As DataTable = m_datasource.RunQuery(sqlStr)
                Dim updstr As String = "update t_umw_items set catalogUid=-" & SG.Rows(0)("autoid") & vbNewLine
                ' Spaces are stripped from sortierung so that the value can be used as a numeric
                ' literal in the SQL.
                updstr &= " where catalogid=" & SR("catalogid") & " and catalogoid=" & SR("catalogoid") & " and cataloguid=" & SG.Rows(0)("sortierung").ToString.Replace(" ", "")
                updstr += " and berid <> 4"
                m_datasource.ExcecuteNonQuery(updstr)

                'Itemref updaten
                updstr = "update t_umw_items set itemidref=-" & SR("autoid").ToString & " where berid=230 and catalogidref=" & SR("catalogid") & " and itemidref=" & SR("sortierung")
                ' berid 230 rows that point at this item through the old catalog id and sortierung
                ' now point at the item's autoid. This has to run before the catalogidref mapping
                ' further down, which changes the catalogidref values matched here.
                m_datasource.ExcecuteNonQuery(updstr)
            Next
            m_datasource.ExcecuteNonQuery("update t_umw_items set catalogUid=-catalogUid where catalogUid<0 and berid <> 4")
            m_datasource.ExcecuteNonQuery("update t_umw_items set itemidref=-itemidref where itemidref<0 and berid=230")


            Dim s As String = "select * from t_umw_items where berid=130 order by autoid desc"
            Dim SItems As DataTable = m_datasource.RunQuery(s)
            ' Second pass over the berid 130 items, read again after the first pass. Here
            ' catalogOid is changed from a berid 110 group's sortierung to that group's autoid.
            For Each SI As DataRow In SItems.Rows
                sqlStr = "select * from t_umw_gruppen where catalogid=" & SI("catalogid") & " and berid=110 and sortierung=" & SI("catalogOid") & " order by autoid desc"
                Dim SG As DataTable = m_datasource.RunQuery(sqlStr)
                Dim updstr As String = "update t_umw_items set catalogOid = -" & SG.Rows(0)("autoid") & vbNewLine
                updstr &= " where catalogid=" & SI("catalogid") & " and catalogOid=" & SG.Rows(0)("sortierung").ToString.Replace(" ", "") & vbNewLine
                updstr += " and berid <> 4"
                m_datasource.ExcecuteNonQuery(updstr)
            Next
            m_datasource.ExcecuteNonQuery("update t_umw_items set catalogOid=-catalogOid where catalogOid<0 and berid <> 4")

            ' Maps the old catalog ids 1 to 5 onto catalogidref for berid 130 items. catalogid
            ' itself is left unchanged here, so the following steps can still match on it.
            s = "update t_umw_items set catalogidref=70 where catalogid=1 and (berid=130  )"
            m_datasource.RunQuery(s)
            s = "update t_umw_items set catalogidref=71 where catalogid=2 and   (berid=130  )"
            m_datasource.RunQuery(s)
            s = "update t_umw_items set catalogidref=72 where catalogid=3  and (berid=130  )"
            m_datasource.RunQuery(s)
            s = "update t_umw_items set catalogidref=225 where catalogid=4  and (berid=130 )"
            m_datasource.RunQuery(s)
            s = "update t_umw_items set catalogidref=226 where catalogid=5  and (berid=130  )"
            m_datasource.RunQuery(s)

            ' The same mapping for berid 230 rows, where the old id sits in catalogidref.
            s = "update t_umw_items set catalogidref=70 where catalogidref=1 and (  berid=230 )"
            m_datasource.RunQuery(s)
            s = "update t_umw_items set catalogidref=71 where catalogidref=2 and   (  berid=230 )"
            m_datasource.RunQuery(s)
            s = "update t_umw_items set catalogidref=72 where catalogidref=3  and (  berid=230 )"
            m_datasource.RunQuery(s)
            s = "update t_umw_items set catalogidref=225 where catalogidref=4  and (  berid=230 )"
            m_datasource.RunQuery(s)
            s = "update t_umw_items set catalogidref=226 where catalogidref=5  and (  berid=230 )"
            m_datasource.RunQuery(s)

            'Einheiten und Maßnahmen umschreiben
            Dim q As String = "select autoid,sortierung from t_umw_definitionen where berid=200 order by autoid desc"
            Dim DefList As DataTable = m_datasource.RunQuery(q)
            ' Replaces catalogid on all items except berid 4 with the autoid of the berid 200
            ' definition whose sortierung held that id. Example: a definition with autoid 312 and
            ' sortierung 3 turns catalogid 3 into -312 and then 312.
            For Each D As DataRow In DefList.Rows
                sqlStr = "update t_umw_items set catalogid=-" & D("autoid") & " where catalogid=" & D("Sortierung") & " and berid <> 4"
                m_datasource.ExcecuteNonQuery(sqlStr)
            Next
            m_datasource.ExcecuteNonQuery("update t_umw_items set catalogid=-catalogid where catalogid<0 and berid <> 4")

            'Maßnahment Itemref nach definitionen umschreiben

            Dim itemref As String = ""
            Dim sqlItemsRef As String = "select * from t_umw_items where berid=230"
            DefList = m_datasource.RunQuery(sqlItemsRef)
            ' For each berid 230 row, looks up the berid 130 items in its (now rewritten) catalog
            ' whose sortierung matches its itemidref as text. Rows with the same catalogid,
            ' catalogOid and old itemidref then get that item's autoid.
            For Each DR As DataRow In DefList.Rows
                sqlStr = "select * from t_umw_items where berid=130 and catalogid=" & DR("catalogid") & " and sortierung='" & DR("itemidref").ToString.Replace(" ", "").Replace("'", "''") & "' order by autoid desc"
                Dim dtItems As DataTable = m_datasource.RunQuery(sqlStr)
                For Each itemRow As DataRow In dtItems.Rows
                    q = "update t_umw_items set itemidref=-" & itemRow("autoid") & " where catalogid=" & DR("catalogid") & " and catalogOid=" & DR("catalogoid") & " and itemidref=" & itemRow("sortierung").ToString.Replace(" ", "") & ""
                    q += " and berid <> 4"
                    itemref &= itemRow("autoid") _
& " , "
                    m_datasource.ExcecuteNonQuery(q)
                Next
            Next
            m_datasource.ExcecuteNonQuery("update t_umw_items set itemidref=-itemidref where itemidref<0 and berid <> 4")


            itemref = itemref

            ' Katalogoid 
            q = "select autoid,berid,catalogid,sortierung from t_umw_gruppen where berid=110 order by autoid desc"
            DefList = m_datasource.RunQuery(q)
            ' berid 120 groups get ogrpid set to the autoid of the berid 110 group in the same
            ' catalog whose sortierung they referenced. This runs before the catalogid mapping
            ' below, because both sides still hold the old catalog ids.
            For Each D As DataRow In DefList.Rows
                q = "update t_umw_gruppen set ogrpid=-" & D("autoid") & " where catalogid=" & D("catalogid") & " and berid=120 and ogrpid=" & D("sortierung")
                m_datasource.ExcecuteNonQuery(q)
            Next
            m_datasource.ExcecuteNonQuery("update t_umw_gruppen set ogrpid=-ogrpid where ogrpid<0 and berid=120")
            ' Maps the old catalog ids to the new ones for berid 110 and 120 groups, after their
            ' ogrpid references have been resolved.
            s = "update t_umw_gruppen set catalogid=70 where catalogid=1 and (berid=110 or berid=120)"
            m_datasource.ExcecuteNonQuery(s)
            s = "update t_umw_gruppen set catalogid=71 where catalogid=2 and (berid=110 or berid=120)"
            m_datasource.ExcecuteNonQuery(s)
            s = "update t_umw_gruppen set catalogid=72 where catalogid=3 and (berid=110 or berid=120)"
            m_datasource.ExcecuteNonQuery(s)
            s = "update t_umw_gruppen set catalogid=225 where catalogid=4 and (berid=110 or berid=120)"
            m_datasource.ExcecuteNonQuery(s)
            s = "update t_umw_gruppen set catalogid=226 where catalogid=5 and (berid=110 or berid=120)"
            m_datasource.ExcecuteNonQuery(s)

            ' berid 200 definitions get the same 1 to 5 mapping on catalogidref as the items.
            Dim sqlRef As String = "update t_umw_definitionen set catalogidref=70 where berid=200 and catalogidref=1"
            m_datasource.ExcecuteNonQuery(sqlRef)

            sqlRef = "update t_umw_definitionen set catalogidref=71 where berid=200 and catalogidref=2"
            m_datasource.ExcecuteNonQuery(sqlRef)

            sqlRef = "update t_umw_definitionen set catalogidref=72 where berid=200 and catalogidref=3"
            m_datasource.ExcecuteNonQuery(sqlRef)
            sqlRef = "update t_umw_definitionen set catalogidref=225 where berid=200 and catalogidref=4"
            m_datasource.ExcecuteNonQuery(sqlRef)

            sqlRef = "update t_umw_definitionen set catalogidref=226 where berid=200 and catalogidref=5"
            m_datasource.ExcecuteNonQuery(sqlRef)


            'Refkatalogoids müssen als Katalog umgeschrieben werden

            sqlRef = "update T_UMW_GRUPPEN set CatalogID=76  where BerID=3 and CatalogID=1"
            ' Register catalogs use a separate mapping. berid 4 items were excluded from every
            ' earlier step by "berid <> 4", so they receive only this mapping and the catalogOid
            ' step that follows.
            m_datasource.ExcecuteNonQuery(sqlRef)
            sqlRef = "update T_UMW_GRUPPEN set CatalogID=77  where BerID=3 and CatalogID=6"
            m_datasource.ExcecuteNonQuery(sqlRef)
            sqlRef = "update T_UMW_GRUPPEN set CatalogID=78  where BerID=3 and CatalogID=7"
            m_datasource.ExcecuteNonQuery(sqlRef)
            sqlRef = "update T_UMW_GRUPPEN set CatalogID=222  where BerID=3 and CatalogID=8"
            m_datasource.ExcecuteNonQuery(sqlRef)

            sqlRef = "update T_UMW_ITEMS set CatalogID=76 where BerID=4 and CatalogID=1"
            m_datasource.ExcecuteNonQuery(sqlRef)
            sqlRef = "update T_UMW_ITEMS set CatalogID=77 where BerID=4 and CatalogID=6"
            m_datasource.ExcecuteNonQuery(sqlRef)
            sqlRef = "update T_UMW_ITEMS set CatalogID=78 where BerID=4 and CatalogID=7"
            m_datasource.ExcecuteNonQuery(sqlRef)
            sqlRef = "update T_UMW_ITEMS set CatalogID=222 where BerID=4 and CatalogID=8"
            m_datasource.ExcecuteNonQuery(sqlRef)
            'Maßnahmengruppen auf neue Rechtsregister umschreiben

            sqlRef = "select autoid,catalogid,sortierung from t_umw_gruppen where berid=3 order by autoid desc"
            DefList = m_datasource.RunQuery(sqlRef)
            ' berid 4 items get catalogOid set to the autoid of the berid 3 group they referenced
            ' by sortierung. By this point both sides already carry the new catalog ids.
            For Each D As DataRow In DefList.Rows
                sqlRef = "update t_umw_items set catalogOid=-" & D("autoid") & " where berid=4 and catalogid=" & D("catalogid") & " and catalogOID=" & D("sortierung")
                m_datasource.ExcecuteNonQuery(sqlRef)
            Next
            m_datasource.ExcecuteNonQuery("update t_umw_items set catalogOid=-catalogOid where catalogOid<0 and berid=4")
            ' The commit comes only after the last step, so a failure at any point leaves the
            ' tables as they were before the run.
            m_datasource.CommitTransaction()
            MsgBox("durch")
        Catch ex As Exception
            m_datasource.RollbackTransaction()
            MsgBox("Fehler" & ex.Message)
        End Try
    End Sub

    Private Sub cmdVerwaltung_MouseClick(sender As Object, e As MouseEventArgs) Handles cmdVerwaltung.MouseClick
        Try
            ' Opens the management menu at the click point, 5 pixels right and down, in
            ' coordinates relative to the button that was clicked.
            cmsVerwaltung.Show(DirectCast(sender, Control), e.Location.X + 5, e.Location.Y + 5)
        Catch ex As Exception
            ShowError(GetType(UwmMain), "Fehler bei der Verwaltung" & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmsBezeichnungAnpassen_Click(sender As Object, e As EventArgs) Handles cmsBezeichnungAnpassen.Click
        Try
            Dim fr As New FBeschreibungen(m_datasource)
            fr.StartPosition = FormStartPosition.CenterParent
            ' The dialog is modal, so LoadIndividuelleTexte runs only after it closes; it runs
            ' however the dialog was closed, so edited descriptions show up right away.
            fr.ShowDialog()

            LoadIndividuelleTexte()
        Catch ex As Exception
            ShowError(GetType(UwmMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmsKorrBearbeiter_Click(sender As Object, e As EventArgs) Handles cmsKorrBearbeiter.Click
        Try

        Catch ex As Exception
            MsgBox(ex.Message)
            LogError(GetType(UwmMain), "Fehler beim Quittieren", ex)
        End Try
    End Sub


End Class
