' Windows form that lists, for the register picked in cmbRechtsregdef, either the persons entered
' as Verantwortung or Bearbeiter on its items or the items that have no person, and rewrites those
' person lists in t_umw_items. The constructor fills both register combos, Load adds the grid
' columns and the person-type choices, and cmdAuswertung runs LoadDaten. LoadDaten fills m_dt and
' the grid and, depending on chkEintraegeOhnePers, either cmbVorh with the persons found or
' cmbLiegenschaften with the Liegenschaften of unassigned items. cmdObjManInt stores the chosen
' replacement pnrs in tbErsetzenDurch.Tag, and cmdZuweisungDurchfuehren builds UPDATE statements
' from that Tag, cmbPerstyp, cmbRechtsregisterErsetzen and whichever of the two combos LoadDaten
' filled. Person columns hold ';'-separated pnr lists, which ListReplace edits entry by entry.
Imports TORTERIO
Imports TORTERIO.XMLStructure
Imports TORTERIO.BLL.Persons
Imports System.Windows.Forms
Imports TORTERIO.BLL

Public Class FAktivePersonen

    ''' <summary>
    ''' Data source for every query and update of the form; the constructor sets it before anything
    ''' is loaded.
    ''' </summary>
    Dim m_ds As ISH.XMLStructure.TORTERIODataSource
    ''' <summary>
    ''' Table bound to the grid, replaced on each LoadDaten run; its columns differ between the two
    ''' modes of chkEintraegeOhnePers.
    ''' </summary>
    Dim m_dt As DataTable

    ''' <summary>
    ''' m_ds must be assigned before LoadComboRechtsregister runs, because that call queries it.
    ''' With AutoGenerateColumns off, only the columns added by LoadStruktur appear, even though
    ''' m_dt can carry many more, such as all of item.*.
    ''' </summary>
    Public Sub New(ByVal ds As TORTERIODataSource)
        MyBase.New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        m_ds = ds
        LoadComboRechtsregister()
        dgStammdaten.AutoGenerateColumns = False
    End Sub

    Private Sub FAktivePersonen_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            LoadStruktur()
            ' An empty Tag lets Tag.ToString run without a null check in cmdObjManInt and in the
            ' updates before any person has been chosen.
            tbErsetzenDurch.Tag = ""
            ' These three texts are compared literally with cmbPerstyp.Text in
            ' cmdZuweisungDurchfuehren, so a change here needs the same change there.
            cmbPerstyp.Items.Add("Beide")
            cmbPerstyp.Items.Add("Verantwortung")
            cmbPerstyp.Items.Add("Bearbeiter")
            cmbPerstyp.SelectedIndex = 0
            ' Stays hidden until LoadDaten decides whether this combo or cmbVorh is shown.
            cmbLiegenschaften.Visible = False
        Catch ex As Exception
            LogHandler.ShowError(GetType(FSortierung), "Fehler beim Laden " & ex.Message, ex)
        End Try
    End Sub

    Private Sub LoadStruktur()

        Try
            ' Each column's data property name must match a column name in the table LoadDaten
            ' binds, in either of its two shapes, for the cell to be filled.
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colAutoID", "ID", "autoid", 10, 50, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colLiegid", "LiegID", "LIEGID", 10, 70, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colWirtschaftskoerper", "Wirtschaftskörper", "wirtschaftskoerper", 10, 120, DataGridViewAutoSizeColumnsMode.Fill, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colParagraph", "Paragraph", "Paragraph", 10, 170, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colPKT", "Nr.", "nr", 10, 50, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colTyp", "Typ", "typ", 10, 100, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colIdent", "Person", "ident", 10, 150, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colAusdat", "Austrittsdatum", "ausdat", 10, 80, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colPensdt", "Pensionsdatum", "pensdt", 10, 80, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colDstnrzkixuser", "DSTNRZK Ixuser", "ixuserDSTNRZK", 10, 80, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colDstnrzkPerson", "DSTNRZK FMS_Person", "persDSTNRZK", 10, 80, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)
            FMCommon.AddTextboxColumnToDG(dgStammdaten, "colPNR", "PNR", "pnr", 10, 80, DataGridViewAutoSizeColumnsMode.None, True, True, "", DataGridViewContentAlignment.MiddleLeft, Nothing)

        Catch ex As Exception
            LogHandler.ShowError(GetType(FSortierung), "Fehler beim Laden der Struktur " & ex.Message, ex)
        End Try
    End Sub

    Private Sub LoadDaten()
        Try
            ' Both combos are hidden first; the chosen branch below shows exactly one of them
            ' again.
            cmbLiegenschaften.Visible = False
            cmbVorh.Visible = False
            Dim sql As String = ""
            ' The two queries are identical except that the unchecked branch adds the filter on
            ' AUSDAT or PENSDT.
            If chkShowAktive.Checked Then

                sql = "select distinct xx.*,rtrim(pers.ident) as ident,pers.AUSDAT,pers.PENSDT,pers.DSTNRZK as persDSTNRZK,ix.DSTNRZK as ixuserDSTNRZK " & vbCrLf

                sql = sql & "from" & vbCrLf
                sql = sql & "(" & vbCrLf

                ' FOR XML PATH('') concatenates every non-empty Verantwortung of the register,
                ' each with ';' appended, and ';;' is collapsed. Example: values "12;34" and "56;"
                ' give "12;34;56;;", which becomes "12;34;56;" before dbo.spSplitString splits it
                ' on ';' into rows with a pnr column.
                sql = sql & "select 'Verantwortung' as Typ, pnr from dbo.spSplitString( replace((" & vbCrLf
                sql = sql & "SELECT Verantwortung + ';'" & vbCrLf
                sql = sql & "FROM T_UMW_ITEMS p2" & vbCrLf
                sql = sql & "WHERE isnull(Verantwortung,'') <> ''  and p2.CatalogIDRef=" & cmbRechtsregdef.SelectedValue & vbCrLf
                sql = sql & "FOR XML PATH('')" & vbCrLf
                sql = sql & "),';;',';') " & vbCrLf
                sql = sql & ",';')" & vbCrLf
                sql = sql & "union all" & vbCrLf
                ' Same concatenation for Bearbeiter, tagged with the type so each person row
                ' records which list it came from.
                sql = sql & "select 'Bearbeiter', pnr from dbo.spSplitString( replace((" & vbCrLf
                sql = sql & "SELECT bearbeiter + ';'" & vbCrLf
                sql = sql & "FROM T_UMW_ITEMS p2" & vbCrLf
                sql = sql & "WHERE isnull(bearbeiter,'') <> ''   and p2.CatalogIDRef=" & cmbRechtsregdef.SelectedValue & vbCrLf
                sql = sql & "FOR XML PATH('')" & vbCrLf
                sql = sql & "),';;',';') " & vbCrLf
                sql = sql & ",';')" & vbCrLf
                sql = sql & ") as xx" & vbCrLf
                ' The inner join drops pnrs without a t_fms_person row, and the left join keeps
                ' persons without an ixUser row. DISTINCT leaves one row per person and type, e.g.
                ' pnr 12 named in ten items yields one Verantwortung row.
                sql = sql & "inner join t_fms_person pers on pers.pnr=xx.PNR " & vbCrLf
                sql = sql & "left join ixUser ix on ix.PNR = pers.pnr" & vbCrLf
                sql = sql & "order by ident" & vbCrLf
            Else

                sql = "select distinct xx.*,rtrim(pers.ident) as ident,pers.AUSDAT,pers.PENSDT,pers.DSTNRZK as persDSTNRZK,ix.DSTNRZK as ixuserDSTNRZK  " & vbCrLf

                sql = sql & "from" & vbCrLf
                sql = sql & "(" & vbCrLf

                sql = sql & "select 'Verantwortung' as Typ, pnr from dbo.spSplitString( replace((" & vbCrLf
                sql = sql & "SELECT Verantwortung + ';'" & vbCrLf
                sql = sql & "FROM T_UMW_ITEMS p2" & vbCrLf
                sql = sql & "WHERE isnull(Verantwortung,'') <> ''  and p2.CatalogIDRef=" & cmbRechtsregdef.SelectedValue & vbCrLf
                sql = sql & "FOR XML PATH('')" & vbCrLf
                sql = sql & "),';;',';') " & vbCrLf
                sql = sql & ",';')" & vbCrLf
                sql = sql & "union all" & vbCrLf
                sql = sql & "select 'Bearbeiter', pnr from dbo.spSplitString( replace((" & vbCrLf
                sql = sql & "SELECT bearbeiter + ';'" & vbCrLf
                sql = sql & "FROM T_UMW_ITEMS p2" & vbCrLf
                sql = sql & "WHERE isnull(bearbeiter,'') <> ''   and p2.CatalogIDRef=" & cmbRechtsregdef.SelectedValue & vbCrLf
                sql = sql & "FOR XML PATH('')" & vbCrLf
                sql = sql & "),';;',';') " & vbCrLf
                sql = sql & ",';')" & vbCrLf
                sql = sql & ") as xx" & vbCrLf
                sql = sql & "inner join t_fms_person pers on pers.pnr=xx.PNR " & vbCrLf
                sql = sql & "left join ixUser ix on ix.PNR = pers.pnr" & vbCrLf
                ' Keeps only persons with an Austrittsdatum or Pensionsdatum filled in.
                sql = sql & "where  (len(ausdat)>0 or len(pensdt) > 0)" & vbCrLf
                sql = sql & "order by ident" & vbCrLf
            End If



            ' In this mode the person query built above is replaced entirely, and items with an
            ' empty person column are listed instead.
            If chkEintraegeOhnePers.Checked Then
                cmbLiegenschaften.Visible = True

                Label2.Text = "Liegenschaften"
                ' One SELECT per empty column, so an item with both columns empty appears twice,
                ' once per type. Wirtschaftskoerper falls back to the liegid when no
                ' t_liegenschaft row matches its first six characters.
                sql = "select 'Verantwortung' as Typ,def.liegid,item.*,def.Status,isnull(lieg.wirtschaftskoerper,def.liegid) as wirtschaftskoerper,itemb.Paragraph as ParagraphB,itemb.RelevanteVerpflichtung as RelevanteVerpflichtungB" & vbCrLf
                sql = sql & "from T_UMW_ITEMS item" & vbCrLf
                sql = sql & "left join T_UMW_DEFINITIONEN def on def.AutoID = item.CatalogID" & vbCrLf
                sql = sql & "left join t_liegenschaft lieg on lieg.liegid=left(def.liegid,6)" & vbCrLf
                sql = sql & "left join t_umw_items itemB on itemb.AutoID = item.ItemIDRef" & vbCrLf
                ' The '--' in this string comments out only up to the vbCrLf, so the condition
                ' appended on the next line still applies.
                sql = sql & "WHERE (len(item.Verantwortung) = 0 or item.verantwortung is null)  and item.CatalogIDRef=" & cmbRechtsregdef.SelectedValue & " and item.berid=230  and def.Status is null --and catalogid=663" & vbCrLf
                'Wenn liegid!=null bedingung rausnehmen
                sql = sql & "and def.LiegID is not null and item.freigegeben=1" & vbCrLf
                sql = sql & "union all" & vbCrLf
                sql = sql & "select 'Bearbeiter' ,def.LiegID,  item.*,def.Status,isnull(lieg.wirtschaftskoerper,def.liegid) as wirtschaftskoerper,itemb.Paragraph as ParagraphB,itemb.RelevanteVerpflichtung as RelevanteVerpflichtungB" & vbCrLf
                sql = sql & "from T_UMW_ITEMS item" & vbCrLf
                sql = sql & "left join T_UMW_DEFINITIONEN def on def.AutoID = item.CatalogID" & vbCrLf
                sql = sql & "left join t_liegenschaft lieg on lieg.liegid=left(def.liegid,6)" & vbCrLf
                sql = sql & "left join t_umw_items itemB on itemb.AutoID = item.ItemIDRef" & vbCrLf
                sql = sql & "WHERE (len(item.bearbeiter) = 0 or item.bearbeiter is null)   and item.CatalogIDRef=" & cmbRechtsregdef.SelectedValue & " and item.berid=230 and def.Status is null --and catalogid=663" & vbCrLf
                'Wenn liegid!=null bedingung rausnehmen
                sql = sql & "and def.LiegID is not null and item.freigegeben=1" & vbCrLf
                ' Sorting by liegid puts the entries of cmbLiegenschaften in liegid order.
                sql = sql & " order by def.liegid " & vbCrLf
                ' This first result only feeds the distinct liegid list for cmbLiegenschaften; the
                ' grid gets a separate run of the same query below.
                Dim dt As DataTable = m_ds.RunQuery(sql)
                Dim liegids As DataTable
                liegids = New DataTable()
                liegids.Columns.Add("liegid")
                liegids.Columns.Add("Wirtschaftskoerper")
                Dim listeliegid As New List(Of String)
                For Each row As DataRow In dt.Rows
                    ' Keeps the first row per liegid. The LiegID filter in the query means no null
                    ' reaches this comparison.
                    If Not listeliegid.Contains(row("liegid")) Then
                        listeliegid.Add(row("liegid"))
                        Dim datarowliegid As DataRow
                        datarowliegid = liegids.NewRow()
                        datarowliegid("liegid") = row("liegid").ToString
                        datarowliegid("Wirtschaftskoerper") = row("Wirtschaftskoerper").ToString
                        liegids.Rows.Add(datarowliegid)
                    End If
                Next
                cmbLiegenschaften.DisplayMember = "Wirtschaftskoerper"
                cmbLiegenschaften.ValueMember = "liegid"
                cmbLiegenschaften.DataSource = liegids


                Dim dtCopy As DataTable = m_ds.RunQuery(sql)
                For Each row As DataRow In dtCopy.Rows
                    ' Empty fields are filled from the item referenced by ItemIDRef. Example: an
                    ' item with no Paragraph pointing to an item with Paragraph "5" shows "5".
                    If IsDBNull(row("paragraph")) Then
                        row("paragraph") = row("paragraphB")
                    End If
                    If IsDBNull(row("RelevanteVerpflichtung")) Then
                        row("RelevanteVerpflichtung") = row("RelevanteVerpflichtungB")
                    End If

                Next
                m_dt = dtCopy
            Else
                cmbVorh.Visible = True
                Label2.Text = "vorh. Personen"


                ' dtpers gathers one entry per pnr for cmbVorh, while dtAbfrage keeps one row per
                ' pnr and type.
                Dim pnrs As New List(Of String) ''Falls doppelte vorhanden sind
                Dim dtpers As New DataTable ''Datatable für die Persnrn
                dtpers.Columns.Add("pnr")
                dtpers.Columns.Add("ident")
                Dim dtAbfrage As DataTable = m_ds.RunQuery(sql)

                ' These columns are added so that the clone below carries every grid column; in
                ' dtAbfrage itself they stay empty.
                dtAbfrage.Columns.Add("autoid")
                dtAbfrage.Columns.Add("wirtschaftskoerper")
                dtAbfrage.Columns.Add("paragraph")
                dtAbfrage.Columns.Add("nr")
                dtAbfrage.Columns.Add("LiegiD")
                ' Clone copies only the schema, so dtNeu starts without rows.
                Dim dtNeu = dtAbfrage.Clone()


                For Each row As DataRow In dtAbfrage.Rows
                    ' A person listed under both types still gets a single cmbVorh entry.
                    If Not pnrs.Contains(row("pnr")) Then
                        pnrs.Add(row("pnr"))
                        Dim datarow As DataRow
                        datarow = dtpers.NewRow()
                        datarow("ident") = row("ident").ToString
                        datarow("pnr") = row("pnr").ToString
                        dtpers.Rows.Add(datarow)
                    End If
                    ' One query runs per person row; the row's type comes back as unterscheidung
                    ' and ends up in the typ column of the grid.
                    sql = "select item.autoid,lieg.Wirtschaftskoerper,def.name,def.LiegID,  isnull(item.paragraph,itemb.paragraph) as paragraph,isnull(item.nr,itemb.nr) as nr,'" & row("typ") & "' as unterscheidung " & vbCrLf
                    sql = sql & "from t_umw_items  item" & vbCrLf
                    sql = sql & "left join T_UMW_DEFINITIONEN def on def.AutoID = item.CatalogID" & vbCrLf
                    sql = sql & "left join T_LIEGENSCHAFT lieg on lieg.LIEGID = left(def.LiegID,6)" & vbCrLf
                    sql = sql & "left join t_umw_items itemB on item.ItemIDRef = itemb.AutoID" & vbCrLf
                    sql = sql & "where item.CatalogIDRef =" & cmbRechtsregdef.SelectedValue & vbCrLf
                    sql = sql & "and item.berid=230 and " & vbCrLf
                    ' typ is always one of the two literals from the union, so exactly one LIKE
                    ' condition completes the trailing "and" above.
                    If row("typ") = "Bearbeiter" Then
                        ' The list gets a ';' at both ends, so LIKE finds the pnr only as a whole
                        ' entry of the ';'-separated list.
                        sql = sql & " ';' + item.Bearbeiter + ';' like '%;" & SqlText(row("pnr")) & ";%'" & vbCrLf

                    ElseIf row("typ") = "Verantwortung" Then
                        sql = sql & " ';' + item.Verantwortung + ';' like '%;" & SqlText(row("pnr")) & ";%'" & vbCrLf
                    End If
                    sql = sql & "and def.name is not null and def.status is null" & vbCrLf
                    Dim dtEinheiten = m_ds.RunQuery(sql)

                    ' Each matching item becomes one grid row, combining item fields with the
                    ' person fields of the outer row.
                    For Each rowE As DataRow In dtEinheiten.Rows
                        Dim rowNeu As DataRow = dtNeu.NewRow
                        rowNeu("autoid") = rowE("autoid")
                        rowNeu("wirtschaftskoerper") = rowE("wirtschaftskoerper").ToString
                        rowNeu("Paragraph") = rowE("Paragraph").ToString
                        rowNeu("nr") = rowE("nr").ToString
                        rowNeu("ident") = row("ident").ToString
                        rowNeu("ausdat") = row("ausdat").ToString
                        rowNeu("pensdt") = row("pensdt").ToString
                        rowNeu("persDSTNRZK") = row("persDSTNRZK").ToString
                        rowNeu("ixuserDSTNRZK") = row("ixuserDSTNRZK").ToString
                        rowNeu("pnr") = row("pnr").ToString
                        rowNeu("typ") = rowE("unterscheidung").ToString
                        rowNeu("liegid") = rowE("liegid").ToString
                        dtNeu.Rows.Add(rowNeu)
                    Next
                Next
                ' cmbVorh returns the pnr as SelectedValue, which is the entry
                ' cmdZuweisungDurchfuehren replaces or removes.
                cmbVorh.DisplayMember = "ident"
                cmbVorh.ValueMember = "pnr"
                cmbVorh.DataSource = dtpers

                m_dt = dtNeu


            End If


            dgStammdaten.DataSource = m_dt

        Catch ex As Exception
            LogHandler.ShowError(GetType(FSortierung), "Fehler beim Laden der Daten " & ex.Message, ex)
        End Try
    End Sub
    Private Sub LoadComboRechtsregister()
        Try
            ' The same register list feeds both combos, cmbRechtsregdef for reading and
            ' cmbRechtsregisterErsetzen for the target of updates.
            Dim sql = "select * from t_umw_definitionen where status is null and berid=100"
            Dim dtRR As DataTable = m_ds.RunQuery(sql)
            cmbRechtsregdef.DisplayMember = "name"
            cmbRechtsregdef.ValueMember = "autoid"
            cmbRechtsregdef.DataSource = dtRR
            ' A separate copy gives the second combo its own currency manager, so selecting in one
            ' combo does not move the other.
            Dim dtRR2 As DataTable = dtRR.Copy
            cmbRechtsregisterErsetzen.DisplayMember = "name"
            cmbRechtsregisterErsetzen.ValueMember = "autoid"
            cmbRechtsregisterErsetzen.DataSource = dtRR2
        Catch ex As Exception
            LogHandler.ShowError(GetType(FAktivePersonen), "Fehler beim Befüllen der Auswahlbox " & vbNewLine & ex.Message, ex)

        End Try

    End Sub
    Private Sub dgStammdaten_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgStammdaten.CellContentClick

        Try


            ' Clicks on header cells report index -1 and are ignored.
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            If dgStammdaten.Columns(e.ColumnIndex).Name = "colDelete" Then
                If MsgBox("Wollen Sie die Einheit wirklich löschen?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                End If


            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FSortierung), "Fehler" & ex.Message, ex)
        End Try
    End Sub

    Private Sub dgStammdaten_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgStammdaten.CellValueChanged

    End Sub

    Private Sub Speichern()
        Try
            For Each row As DataRow In m_dt.Rows
                If row.RowState = DataRowState.Modified Then

                End If
            Next

            MsgBox("Speichern erfolgreich", MsgBoxStyle.Information)
        Catch ex As Exception
            LogHandler.ShowError(GetType(FSortierung), "Fehler beim Speichern " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmdAuswertung_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAuswertung.Click
        ' The grid is filled only here, not when the checkboxes or the register selection change.
        LoadDaten()
    End Sub

    Private Sub cmdObjManInt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdObjManInt.Click
        Try

            ' The current Tag is passed into the selector together with the data source.
            Dim selector = New PersonSelector(tbErsetzenDurch.Tag.ToString, 1, m_ds, PersonSelector.FormContent.AllPerson, PersonSelector.FormInitialState.AllPerson, PersonSelector.ExternalActions.ShowInactivePersons, Nothing)

            If selector.ShowSelector(Nothing) = System.Windows.Forms.DialogResult.OK Then
                ' Tag holds the chosen pnrs for the updates, while Text holds the names; the
                ' updates test Text for emptiness and write values from Tag.
                tbErsetzenDurch.Tag = selector.PNRs
                tbErsetzenDurch.Text = selector.Names

            End If

        Catch ex As Exception
            LogHandler.ShowError(GetType(FAktivePersonen), "Fehler bei der Personenauswahl " & vbNewLine & ex.Message, ex)

        End Try
    End Sub

    Private Sub cmdZuweisungDurchfuehren_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdZuweisungDurchfuehren.Click
        Try
            ' Which mode applies is read from the checkbox at click time.
            If Not chkEintraegeOhnePers.Checked Then
                If MsgBox("Wollen Sie die Personenzuweisung ändern", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' This mode rewrites every item of the register chosen in
                    ' cmbRechtsregisterErsetzen, without a berid filter. Items that lack the pnr
                    ' are still rewritten by ListReplace, e.g. "34" becomes "34;".
                    Dim sqlBear As String = "update t_umw_items set "
                    If cmbPerstyp.Text = "Beide" Then
                        ' With no replacement chosen, the pnr is deleted together with its
                        ' separator. Example: "12;34;" with 12 removed becomes "34;".
                        If tbErsetzenDurch.Text = String.Empty Then
                            sqlBear = sqlBear & " verantwortung= " & ListReplace("verantwortung", cmbVorh.SelectedValue, "") & " ," & vbCrLf
                            sqlBear = sqlBear & " bearbeiter= " & ListReplace("bearbeiter", cmbVorh.SelectedValue, "") & " "
                        Else
                            ' The ';' is stripped from the new value because ListReplace puts the
                            ' separators around it. Example: "12;34;" with 12 replaced by Tag
                            ' "56;" becomes "56;34;".
                            sqlBear = sqlBear & " verantwortung= " & ListReplace("verantwortung", cmbVorh.SelectedValue, tbErsetzenDurch.Tag.ToString.Replace(";", "")) & " ," & vbCrLf
                            sqlBear = sqlBear & " bearbeiter= " & ListReplace("bearbeiter", cmbVorh.SelectedValue, tbErsetzenDurch.Tag.ToString.Replace(";", "")) & " "
                        End If
                    ElseIf cmbPerstyp.Text = "Verantwortung" Then
                        If tbErsetzenDurch.Text = String.Empty Then
                            sqlBear = sqlBear & " verantwortung= " & ListReplace("verantwortung", cmbVorh.SelectedValue, "") & " " & vbCrLf
                        Else
                            sqlBear = sqlBear & " verantwortung= " & ListReplace("verantwortung", cmbVorh.SelectedValue, tbErsetzenDurch.Tag.ToString.Replace(";", "")) & " " & vbCrLf
                        End If
                    ElseIf cmbPerstyp.Text = "Bearbeiter" Then
                        If tbErsetzenDurch.Text = String.Empty Then
                            sqlBear = sqlBear & " bearbeiter= " & ListReplace("bearbeiter", cmbVorh.SelectedValue, "") & " "
                        Else
                            sqlBear = sqlBear & " bearbeiter= " & ListReplace("bearbeiter", cmbVorh.SelectedValue, tbErsetzenDurch.Tag.ToString.Replace(";", "")) & " "
                        End If
                    End If

                    ' The target register comes from cmbRechtsregisterErsetzen, which follows
                    ' cmbRechtsregdef but can be set to another register.
                    sqlBear = sqlBear & "where catalogidref=" & cmbRechtsregisterErsetzen.SelectedValue

                    m_ds.ExcecuteNonQuery(sqlBear)

                    MsgBox("Personen erfolgreich angepasst", MsgBoxStyle.Information)

                End If
            Else ''Wenn Einheiten ohne Perszuweisung anzeigen angehakt wurden
                If MsgBox("Wollen Sie die Zuweisungen ändern", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' This mode only fills empty person columns of items whose definition has the
                    ' liegid chosen in cmbLiegenschaften.
                    Dim sqlBear As String = " "

                    ' Two separate UPDATEs let each column be filled only where it is empty. An
                    ' item with empty Verantwortung and a filled Bearbeiter only gets
                    ' Verantwortung set.
                    If cmbPerstyp.Text = "Beide" Then
                        sqlBear = "update t_umw_items set "
                        ' Here the Tag is written as it stands, separators included, since the
                        ' column was empty.
                        sqlBear = sqlBear & " verantwortung='" & SqlText(tbErsetzenDurch.Tag.ToString) & "' " & vbCrLf
                        sqlBear = sqlBear & "where berid=230 and (len(verantwortung) = 0 or verantwortung is null) and catalogidref=" & cmbRechtsregisterErsetzen.SelectedValue & vbCrLf
                        ' The subquery limits the update to definitions of this register that
                        ' carry the chosen liegid.
                        sqlBear = sqlBear & "and catalogid in (select autoid from t_umw_definitionen where CatalogIDRef=" & cmbRechtsregisterErsetzen.SelectedValue & " and liegid='" & SqlText(cmbLiegenschaften.SelectedValue) & "')"
                        m_ds.ExcecuteNonQuery(sqlBear)
                        sqlBear = "update t_umw_items set "
                        sqlBear = sqlBear & " bearbeiter='" & SqlText(tbErsetzenDurch.Tag.ToString) & "' "
                        sqlBear = sqlBear & "where berid=230 and (len(bearbeiter) = 0 or bearbeiter is null)  and catalogidref=" & cmbRechtsregisterErsetzen.SelectedValue & vbCrLf
                        sqlBear = sqlBear & "and catalogid in (select autoid from t_umw_definitionen where CatalogIDRef=" & cmbRechtsregisterErsetzen.SelectedValue & " and liegid='" & SqlText(cmbLiegenschaften.SelectedValue) & "')"
                        m_ds.ExcecuteNonQuery(sqlBear)
                    ElseIf cmbPerstyp.Text = "Verantwortung" Then
                        sqlBear = "update t_umw_items set "

                        sqlBear = sqlBear & " verantwortung='" & SqlText(tbErsetzenDurch.Tag.ToString) & "' " & vbCrLf
                        sqlBear = sqlBear & "where berid=230 and (len(verantwortung) = 0 or verantwortung is null) and catalogidref=" & cmbRechtsregisterErsetzen.SelectedValue & vbCrLf
                        sqlBear = sqlBear & "and catalogid in (select autoid from t_umw_definitionen where CatalogIDRef=" & cmbRechtsregisterErsetzen.SelectedValue & " and liegid='" & SqlText(cmbLiegenschaften.SelectedValue) & "')"

                        m_ds.ExcecuteNonQuery(sqlBear)
                    ElseIf cmbPerstyp.Text = "Bearbeiter" Then
                        sqlBear = "update t_umw_items set "
                        sqlBear = sqlBear & " bearbeiter='" & SqlText(tbErsetzenDurch.Tag.ToString) & "' "
                        sqlBear = sqlBear & "where berid=230 and (len(bearbeiter) = 0 or bearbeiter is null)  and catalogidref=" & cmbRechtsregisterErsetzen.SelectedValue & vbCrLf
                        sqlBear = sqlBear & "and catalogid in (select autoid from t_umw_definitionen where CatalogIDRef=" & cmbRechtsregisterErsetzen.SelectedValue & " and liegid='" & SqlText(cmbLiegenschaften.SelectedValue) & "')"
                        m_ds.ExcecuteNonQuery(sqlBear)
                    End If
                    MsgBox("Personen erfolgreich angepasst", MsgBoxStyle.Information)
                End If
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FAktivePersonen), "Fehler beim Zuweisen " & vbNewLine & ex.Message, ex)
        End Try

    End Sub


    Private Sub chkShowAktive_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowAktive.CheckedChanged
        Try
        Catch ex As Exception
            LogHandler.ShowError(GetType(FAktivePersonen), "Fehler beim Befüllen der Daten" & vbNewLine & ex.Message, ex)

        End Try

    End Sub

    Private Sub cmbRechtsregdef_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRechtsregdef.SelectedIndexChanged
        ' Keeps the replacement target on the register being viewed by default.
        cmbRechtsregisterErsetzen.SelectedValue = cmbRechtsregdef.SelectedValue
    End Sub

    Private Function SqlText(ByVal value As Object) As String
        ' Nothing and DBNull become empty text. Otherwise quotes are doubled so the value can sit
        ' inside a quoted SQL literal, e.g. a'b becomes a''b.
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return value.ToString().Replace("'", "''")
    End Function

    ''' <summary>
    ''' SQL for the ';'-separated list in column with the whole entry oldPnr replaced by newPnr, or
    ''' removed when newPnr is empty. Both ends get a ';' (a trailing ";;" collapses), so an entry
    ''' matches only as ";pnr;" and an empty oldPnr matches none. Example: "12;123" with 12 replaced
    ''' by 56 becomes "56;123;".
    ''' </summary>
    Private Function ListReplace(ByVal column As String, ByVal oldPnr As Object, ByVal newPnr As String) As String
        ' With an empty newPnr the match is replaced by a single ';', which keeps exactly one
        ' separator between the neighbours, e.g. ";34;12;56;" becomes ";34;56;".
        Dim list As String = "replace(replace(';' + " & column & " + ';', ';;', ';'), ';" & SqlText(oldPnr) & ";', ';" & SqlText(newPnr) & If(newPnr = "", "", ";") & "')"
        ' Starting at character 2 drops the leading ';' added above. The length len(list) is one
        ' more than what remains, which SUBSTRING tolerates by stopping at the end of the text.
        Return "substring(" & list & ", 2, len(" & list & "))"
    End Function
End Class
