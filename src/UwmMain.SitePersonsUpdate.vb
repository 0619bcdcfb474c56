' For each grid row marked in colSelected, rewrites the verantwortung and bearbeiter columns of
' t_umw_items rows that reference a source item, within the catalog chosen in cmbKataloge. The
' inventory number is split into a six-character site key and an optional three-character object
' key, which select the source items. Each person number on a source item is resolved through a
' cascade of lookups: object level, then site level, then entries with neither site nor object,
' and finally FMPersonVirtuelle.GetZuweisungRealePersonen. The merged names are written back with
' plain SQL text, and every text value is escaped by SqlText first.
Option Explicit On

Imports TORTERIO.BLL
Imports TORTERIO.Parsers
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure
Imports System.Data.Common

Partial Public Class UwmMain
    ''' <summary>
    ''' Verdoppelt Hochkommas, damit ein Wert sicher in einem SQL-Text steht.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        ' Nothing is returned as is; VB string concatenation treats it as an empty piece, so
        ' callers can splice the result directly.
        If value Is Nothing Then Return value
        ' Only single quotes are doubled, so "O'Brien" becomes "O''Brien"; LIKE wildcards such as
        ' % and _ pass through unchanged.
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    '''ändert bei allen Inventarnummern einer Liegenschaft die Personenzuordnung- es wird dieselbe wie bei kamis verwendet.
    ''' In kamis ist eine virtuelle Anlage/ person: Kategorie FMS*Person,Liegenschaft, Bauwerk, Raum usw.
    ''' existiert so eine Kategorie dann wird diese Person als Bearbeiter verwendet für die Anlagen die der selben Liegenschaft zugeordnet sind
    ''' Das gleiche gilt für die Verantwortlichen.
    ''' In dieser Methode wird aus der virtuellen Person (Inventarnummer) zuerst die Personallistet, dann pro Personenkategorie wird die Einträge der Personenliste durchsucht ( ob eine Kategorie mit Bauwerk, Liegenscahft, Raum existiert
    ''' wenn ja, dann wird dieser Wert als Bearbeiter eingetragen und nicht der vom virtuellen Kamis-Person
    ''' </summary>
    Private Sub UpdateDerPersonenZuEinerLiegenschaft()
        ' Any exception aborts the remaining rows and skips the success message. No transaction is
        ' opened in this method, so statements already executed are not rolled back by it.
        Try
            ' The catalog id filters the source items and is also matched against catalogidref in
            ' both updates.
            Dim catID As Integer = CInt(cmbKataloge.ComboBox.SelectedValue)

            Dim ds As TORTERIODataSource = m_datasource
            Dim rkvid As String = ""
            Dim ObjID As String = ""
            Dim anlage As String = ""
            Dim strLiegID As String = ""

            For Each row As DataGridViewRow In dgInv.Rows
                ' Option Strict is off, so an empty cell compares as 0 and the row counts as
                ' unselected.
                If row.Cells("colSelected").Value <> 0 Then
                    ' A number shorter than six characters is taken whole.
                    rkvid = Strings.Left(row.Cells(colInventarnr.Name).Value.ToString, 6)
                    ' For "123456-789", rkvid is "123456" and ObjID is "789". The character at
                    ' index 6 is skipped, and ObjID takes the next three characters.
                    If row.Cells(colInventarnr.Name).Value.ToString.Length > 6 Then
                        ObjID = row.Cells(colInventarnr.Name).Value.ToString.Substring(7, 3)
                    Else
                        ObjID = ""
                    End If
                    anlage = CStr(row.Cells(colAnlage.Name).Value)
                    ' Gives "123456-789" with an object key and "123456-" without one; the later
                    ' TrimEnd("-"c) reduces the latter to "123456".
                    strLiegID = rkvid & "-" & ObjID
                    Dim lstcmd As New List(Of DbParameter)
                    lstcmd.Add(m_datasource.GetNewParameter("@rkvid", rkvid))
                    lstcmd.Add(m_datasource.GetNewParameter("@catalogid", catID))
                    ' The procedure's itemid values are added to the text query below as extra
                    ' source items for this site and catalog.
                    Dim dtb = m_datasource.ExcecuteProcedureQuery("dbo.spGetUmweltAnlagenItems", lstcmd.ToArray)
                    Dim Items As String = ""
                    ' Builds a comma list: item ids 5 and 9 give "5,9,", which the TrimEnd below
                    ' turns into "5,9".
                    For Each r As DataRow In dtb.Rows
                        Items &= r("itemid") & ","
                    Next


                    Items = Items.TrimEnd(","c)

                    ' Source items have berid 130 in the chosen catalog and match the site key
                    ' anywhere in liegid, or the anlage text anywhere in objekttyp, because each
                    ' pattern is wrapped in %.
                    Dim strsql = "select * from t_umw_items where berid =130 and   CatalogID=" & catID & " and (liegid like '%" & SqlText(rkvid) & "%' or liegid like '%" & SqlText(rkvid) & "-" & SqlText(ObjID) & "%' or objekttyp like '%" & SqlText(anlage) & "%')" & vbCrLf
                    ' The union is added only when the list has entries, because "in ()" would not
                    ' be valid SQL.
                    If Items <> String.Empty Then
                        strsql &= "union select * from t_umw_items where autoid in (" & Items & ")  and (status is null or status <> 'del')"
                    End If

                    Dim dt = ds.RunQuery(strsql)


                    For Each dr As DataRow In dt.Rows
                        ' Both strings are reset for every source item, so each update carries
                        ' only that item's names.
                        Dim verantwortliche As String = ""
                        Dim bearbeiter As String = ""
                        If dr("nr") = 152 Then Dim er As String = ""

                        ' Empty pieces from leading, trailing or doubled semicolons are skipped by
                        ' the check below.
                        Dim strarr() As String = dr("verantwortung").ToString.Split(";")
                        For Each item As String In strarr
                            If item <> String.Empty Then
                                strsql = "Select * From t_fms_person where pnr='" & SqlText(item.ToString.Replace(";", "")) & "'"
                                ' Only numbers found in t_fms_person go through the cascade; any
                                ' other entry is kept exactly as written.
                                Dim ptb = m_datasource.RunQuery(strsql)
                                If ptb.Rows.Count > 0 Then
                                    Dim strSQl1 As String = ""
                                    Dim dtb1 As DataTable = Nothing
                                    ' Without an object key, dtb1 stays Nothing and the lookup
                                    ' drops straight to site level.
                                    If ObjID <> String.Empty Then


                                        ' Finds rows in any kategorie that also holds a row whose
                                        ' refpnr is this person, restricted to this site and
                                        ' object; resolvePNRS supplies the pnr column.
                                        strSQl1 = "select   dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                        strSQl1 &= "And lieg_id='" & SqlText(rkvid) & "' and obj_id = '" & SqlText(ObjID) & "'"
                                        dtb1 = m_datasource.RunQuery(strSQl1)
                                    Else

                                    End If

                                    ' Only the first row is used, and an empty pnr there falls
                                    ' through to the next, wider level.
                                    If dtb1 IsNot Nothing AndAlso dtb1.Rows.Count > 0 AndAlso dtb1.Rows(0)("PNR") <> String.Empty Then
                                        item = dtb1.Rows(0)("PNR")
                                    Else

                                        strSQl1 = "select  dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                        ' Site-level match: rows for this site that have no
                                        ' object.
                                        strSQl1 &= "And lieg_id='" & SqlText(rkvid) & "' and obj_id is null"
                                        Dim dtb2 = m_datasource.RunQuery(strSQl1)
                                        If dtb2.Rows.Count > 0 AndAlso dtb2.Rows(0)("PNR") <> String.Empty Then
                                            item = dtb2.Rows(0)("PNR")
                                        Else
                                            ' Only assignments without site and object qualify
                                            ' here, as in the processor chain below.
                                            strSQl1 = "Select    dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                            strSQl1 &= "And lieg_id Is null And obj_id Is null "
                                            Dim dtb3 = m_datasource.RunQuery(strSQl1)
                                            ' When no global entry matches either, the person list
                                            ' from GetZuweisungRealePersonen is used instead.
                                            If dtb3.Rows.Count > 0 AndAlso dtb3.Rows(0)("PNR") <> String.Empty Then
                                                item = dtb3.Rows(0)("PNR")
                                            Else
                                                ' PersList is filled by the library call and read
                                                ' afterwards; each name gets a trailing semicolon,
                                                ' e.g. "P1;P2;".
                                                Dim PersList As New HashSet(Of String)

                                                Dim strPersNAme As String = ""
                                                Dim persarr() As String = item.ToString.Split(";")
                                                For Each itemp As String In persarr
                                                    If itemp <> String.Empty Then
                                                        Call ISH.BLL.FMPersonVirtuelle.GetZuweisungRealePersonen(ds, itemp, True, 1, PersList)
                                                        For Each pers As String In PersList
                                                            strPersNAme &= pers & ";"
                                                        Next
                                                    End If
                                                Next
                                                item = strPersNAme
                                            End If
                                        End If
                                    End If

                                End If
                                ' The first resolved value is taken whole, and later values add
                                ' only names not yet present. For example, "P1;P2" followed by
                                ' "P2;P3" gives "P1;P2;P3".
                                If verantwortliche <> String.Empty Then
                                    Dim persarr() As String = item.ToString.Split(";")
                                    For Each persName As String In persarr
                                        If persName <> String.Empty Then
                                            If Not verantwortliche.Split(";"c).Contains(persName) Then verantwortliche &= ";" & persName
                                        End If
                                    Next
                                Else
                                    verantwortliche = item
                                End If
                            End If
                        Next

                        ' An empty result issues no update, so the stored verantwortung stays
                        ' unchanged.
                        If verantwortliche.ToString <> String.Empty Then
                            Dim cmdSql = "update t_umw_items set" & vbCrLf
                            cmdSql &= "verantwortung='" & SqlText(verantwortliche) & "'" & vbCrLf
                            ' Targets items that reference the source item through itemidref and
                            ' the chosen catalog through catalogidref.
                            cmdSql &= "where catalogidref=" & catID & vbCrLf
                            cmdSql &= "and itemidref=" & dr("autoid") & vbCrLf
                            cmdSql &= "and status is null" & vbCrLf
                            ' Only open items whose catalog definition has the site key as LiegID,
                            ' with any trailing dash removed, and a null status are updated.
                            cmdSql &= "and catalogid in (select autoid from t_umw_definitionen where LiegID = '" & SqlText(strLiegID.TrimEnd("-"c)) & "' and status is null)" & vbCrLf
                            ds.ExcecuteNonQuery(cmdSql)
                        End If

                        'Bearbeiter
                        Dim bearbeitungsliste As New List(Of String)
                        ' Editors go through the same cascade but are collected in
                        ' bearbeitungsliste, which keeps first-seen order and holds each name
                        ' once.
                        strarr = dr("bearbeiter").ToString.Split(";")
                        For Each item As String In strarr
                            If item <> String.Empty Then
                                strsql = "Select * From t_fms_person where pnr='" & SqlText(item.ToString.Replace(";", "")) & "'"
                                Dim ptb = m_datasource.RunQuery(strsql)
                                If ptb.Rows.Count > 0 Then
                                    Dim strSQl2 As String = ""
                                    Dim dtb1 As DataTable = Nothing
                                    ' As for verantwortung, the object-level query runs only when
                                    ' an object key exists.
                                    If ObjID <> String.Empty Then

                                        strSQl2 = "select   dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                        strSQl2 &= "And lieg_id='" & SqlText(rkvid) & "' and obj_id = '" & SqlText(ObjID) & "'"
                                        dtb1 = m_datasource.RunQuery(strSQl2)
                                    End If

                                    ' Only the first row of each level is used, and an empty pnr
                                    ' falls through to the next level.
                                    If dtb1 IsNot Nothing AndAlso dtb1.Rows.Count > 0 AndAlso dtb1.Rows(0)("PNR") <> String.Empty Then
                                        item = dtb1.Rows(0)("PNR")
                                    Else

                                        strSQl2 = "select  dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                        ' Site-level match without an object.
                                        strSQl2 &= "And lieg_id='" & SqlText(rkvid) & "' and obj_id is null"
                                        Dim dtb2 = m_datasource.RunQuery(strSQl2)
                                        If dtb2.Rows.Count > 0 AndAlso dtb2.Rows(0)("PNR") <> String.Empty Then
                                            item = dtb2.Rows(0)("PNR")
                                        Else

                                            strSQl2 = "Select    dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                            ' Global entries: no site and no object.
                                            strSQl2 &= "And lieg_id Is null And obj_id Is null "

                                            Dim dtb3 = m_datasource.RunQuery(strSQl2)
                                            If dtb3.Rows.Count > 0 AndAlso dtb3.Rows(0)("PNR") <> String.Empty Then
                                                item = dtb3.Rows(0)("PNR")
                                            Else
                                                ' In this branch the names go straight into
                                                ' bearbeitungsliste; strPersNAme is never filled, so
                                                ' item becomes empty and the split loop below adds
                                                ' nothing more.
                                                Dim PersList As New HashSet(Of String)
                                                Dim strPersNAme As String = ""
                                                Dim persarr() As String = item.ToString.Split(";")
                                                For Each itemp As String In persarr
                                                    If itemp <> String.Empty Then

                                                        Call ISH.BLL.FMPersonVirtuelle.GetZuweisungRealePersonen(ds, itemp, True, 1, PersList)
                                                        For Each pers As String In PersList
                                                            If Not bearbeitungsliste.Contains(pers) Then bearbeitungsliste.Add(pers)

                                                        Next
                                                    End If
                                                Next
                                                item = strPersNAme
                                            End If
                                        End If
                                    End If
                                End If

                                ' A resolved value holding several names adds each name once, as
                                ' for the responsible persons above.
                                For Each persName As String In item.ToString.Split(";"c)
                                    If Not bearbeitungsliste.Contains(persName) AndAlso persName <> "" Then bearbeitungsliste.Add(persName)
                                Next
                            End If
                        Next


                        ' Reads t_umw_items_quittiert rows for items that reference this source
                        ' item in the site's catalogs. Unlike the updates, this query does not
                        ' filter on status or catalogidref.
                        Dim strSqlQ As String = "select * from t_umw_items_quittiert where itemautoid in (select autoid from t_umw_items where ItemIDRef=" & dr("autoid") & " and CatalogID in (select autoid from t_umw_definitionen where LiegID = '" & SqlText(strLiegID.TrimEnd("-"c)) & "'))"
                        Dim dtQPers = ds.RunQuery(strSqlQ)
                        For Each drQP As DataRow In dtQPers.Rows
                            ' Each pnr from these rows is appended after the resolved names,
                            ' unless it is already listed.
                            If Not bearbeitungsliste.Contains(CStr(drQP("pnr"))) Then bearbeitungsliste.Add(CStr(drQP("pnr")))
                        Next


                        ' Every name ends with a semicolon, so [P1, P3] gives "P1;P3;". This
                        ' differs from verantwortung, which has no trailing separator.
                        For Each bearbeiteritem In bearbeitungsliste
                            bearbeiter &= bearbeiteritem & ";"
                        Next


                        ' An empty list leaves bearbeiter unchanged. The update otherwise targets
                        ' the same open items as the verantwortung update.
                        If bearbeiter.ToString <> String.Empty Then
                            Dim cmdSql = "update t_umw_items set" & vbCrLf
                            cmdSql &= "bearbeiter='" & SqlText(bearbeiter) & "'" & vbCrLf
                            cmdSql &= "where catalogidref=" & catID & vbCrLf
                            cmdSql &= "and itemidref=" & dr("autoid") & vbCrLf
                            cmdSql &= "and status is null" & vbCrLf
                            cmdSql &= "and catalogid in (select autoid from t_umw_definitionen where LiegID = '" & SqlText(strLiegID.TrimEnd("-"c)) & "' and status is null)" & vbCrLf
                            ds.ExcecuteNonQuery(cmdSql)
                        End If
                    Next
                End If
            Next
            ' Shown after all rows have been processed, even when no row was selected.
            MsgBox("Das Update der Personen war erfolgreich", MsgBoxStyle.Information)
        Catch ex As Exception
            ' Shows the message and passes the exception to LogHandler.ShowError; rows after the
            ' failing one are not processed.
            ISH.LogHandler.ShowError(GetType(UwmMain), "Fehler beim Update der Personen " & vbCrLf & ex.Message, ex)
        End Try


    End Sub

End Class
