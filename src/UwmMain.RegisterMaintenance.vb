' Menu handlers for one-off maintenance of catalogue items in t_umw_items. Each handler runs its
' own queries through the data source and reports the outcome in a message box. Person numbers sit
' in the verantwortung and bearbeiter columns as ";"-separated lists. One handler moves such
' persons to a category person and copies their virtual links, one removes repeated entries, and
' one only lists repeats for the clipboard. The import handler inserts obligations as new items,
' then merges site IDs into them in a second pass that finds them again through the ext_id written
' by the first.
Imports CommonUIControls
Imports TORTERIO
Imports TORTERIO.BLL
Imports ISH.Generic
Imports ISH.Interfaces
Imports ISH.Model
Imports TORTERIO.PlugInLib
Imports TORTERIO.Utilites.Clipboard
Imports TORTERIO.Wpf.Common
Imports TORTERIO.XMLStructure
Imports PMRuntime.ClientInterface

Partial Public Class UwmMain
    ''' <summary>
    ''' Both menu items run the same code: it gathers every distinct person number of the open items
    ''' of catalogue ucatid, maps each one to a category person, copies the virtual person links and
    ''' rewrites the items to that category person.
    ''' </summary>
    Private Sub UpdateRechtsregister2018LROOEAufVirtuelleAutomAnlageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateRechtsregister2018LROOEAufVirtuelleAutomAnlageToolStripMenuItem.Click, UpdateRechtsregister2018DRARALIOAufVirtuelleAutomAnlageToolStripMenuItem.Click
        Try
            ' ucatid feeds the select and both updates, so changing it here retargets all three
            ' statements together.
            Dim ucatid = 1593
            Dim sqlstr As String = ""
            sqlstr = "select  verantwortung,bearbeiter" & vbCrLf
            sqlstr &= "From t_umw_items where catalogid =" & ucatid & vbCrLf
            sqlstr &= "And status is null" & vbCrLf

            Dim dt As DataTable = m_datasource.RunQuery(sqlstr)
            ' pernrlist removes duplicates across both columns and all rows, e.g. rows "1;2;" and
            ' "2;3" give 1, 2, 3. A null column turns into "" through ToString, and its single
            ' empty part is skipped like the empty part after a trailing ";".
            Dim pernrlist As New List(Of String)
            For Each row As DataRow In dt.Rows
                Dim pnrs() As String = row("verantwortung").ToString.Split(";")
                For Each pnr In pnrs
                    If pnr <> String.Empty Then
                        If Not pernrlist.Contains(pnr) Then
                            pernrlist.Add(pnr)
                        End If
                    End If
                Next

                pnrs = row("bearbeiter").ToString.Split(";")
                For Each pnr In pnrs
                    If pnr <> String.Empty Then
                        If Not pernrlist.Contains(pnr) Then
                            pernrlist.Add(pnr)
                        End If
                    End If
                Next
            Next

            Dim sqlUpateStr As String = ""
            For Each pnr In pernrlist
                Dim pernrFunktion As String
                '--überprüfen ob bei Funktionsnummer ein Eintrag gefunden wurde-
                pernrFunktion = "select * from t_fms_person where pnr='" & pnr.Replace("'", "''") & "' and perstype=" & PersonenTyp.FUNKTIONSNUMMER
                Dim dtPernrf As DataTable = m_datasource.RunQuery(pernrFunktion)
                ' A number that matches no function-number person, or more than one, is skipped,
                ' and its items keep that number.
                If dtPernrf.Rows.Count = 1 Then

                    ' The fnam of the function-number person names the category; the category
                    ' person is looked up as vnam "Kategorie(fnam)" with fnam
                    ' "Objektverantwortlicher".
                    Dim ibv As String = dtPernrf.Rows(0)("fnam")

                    Dim personenstr As String = "select * from t_fms_person where vnam='Kategorie(" & ibv.Replace("'", "''") & ")' and fnam='Objektverantwortlicher'" & vbCrLf
                    personenstr &= "and perstype = " & PersonenTyp.GEMEINDE_RECHT_ORGANISATION
                    Dim dt_person As DataTable = m_datasource.RunQuery(personenstr)

                    ' A new number is drawn before it is known to be needed; it is used only when
                    ' no category person exists, otherwise the existing pnr replaces it.
                    Dim gnr As String = FMPerson.GetNextPNR(m_datasource, True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)

                    If dt_person.Rows.Count = 0 Then
                        ' If several category persons match, only the first row's pnr is used.
                        FMPerson.InsertPerson(m_datasource, gnr, "Kategorie(" & ibv & ")", "Objektverantwortlicher", 1, True, PersonenTyp.GEMEINDE_RECHT_ORGANISATION)
                    Else
                        gnr = dt_person.Rows(0)("pnr")
                    End If

                    '--Virtuelle Personen einfügen ----

                    Dim virtualstr = "select * from T_FMS_PERSON_VIRTUELLE where refpnr='" & pnr.Replace("'", "''") & "'"
                    ' Each zuwpnr that is virtually linked to pnr is linked to gnr as well,
                    ' recorded under the current user's ID.
                    Dim vdt As DataTable = m_datasource.RunQuery(virtualstr)
                    If vdt.Rows.Count > 0 Then
                        For Each vrow As DataRow In vdt.Rows
                            FMPersonVirtuelle.InsertVirtuellePerson(m_datasource, gnr, vrow("zuwpnr"), LROOESecurityProvider.CurrentUser.ID)
                        Next
                    End If

                    sqlUpateStr = "update t_umw_items set" & vbCrLf
                    ' Every open item of the catalogue is rewritten for each person number in
                    ' turn, so all items move from pnr to the category person gnr, in both
                    ' verantwortung and bearbeiter. Only whole entries between ";" are replaced:
                    ' the list is framed with ";" for the replace, and the frame is cut off again.
                    sqlUpateStr &= "verantwortung=substring(replace(';' + verantwortung + ';', ';' + @pnr + ';', ';' + @gnr + ';'), 2, len(replace(';' + verantwortung + ';', ';' + @pnr + ';', ';' + @gnr + ';')) - 2)" & vbCrLf
                    sqlUpateStr &= "where status is null and " & " catalogid =" & ucatid
                    ' The numbers are passed as @pnr and @gnr parameters rather than pasted into
                    ' the text. Example with pnr "12", gnr "900" and verantwortung "12;345":
                    ' framed ";12;345;", replaced ";900;345;", cut to "900;345"; "345" stays
                    ' because ";12;" cannot match ";345;".
                    m_datasource.ExcecuteNonQuery(sqlUpateStr, {m_datasource.GetNewParameter("@pnr", pnr), m_datasource.GetNewParameter("@gnr", gnr)})

                    ' The same rewrite is applied to bearbeiter as a separate statement, so both
                    ' columns move for each person number.
                    sqlUpateStr = "update t_umw_items set" & vbCrLf
                    sqlUpateStr &= "bearbeiter=substring(replace(';' + bearbeiter + ';', ';' + @pnr + ';', ';' + @gnr + ';'), 2, len(replace(';' + bearbeiter + ';', ';' + @pnr + ';', ';' + @gnr + ';')) - 2)" & vbCrLf
                    sqlUpateStr &= "where status is null and " & " catalogid =" & ucatid
                    m_datasource.ExcecuteNonQuery(sqlUpateStr, {m_datasource.GetNewParameter("@pnr", pnr), m_datasource.GetNewParameter("@gnr", gnr)})


                End If


            Next

            ' This message appears only after every collected person number has been handled.
            MsgBox("Durch")
        Catch ex As Exception
            ' An error ends the loop at that person; statements already executed for earlier
            ' persons are not undone by this handler.
            LogHandler.ShowError(GetType(UwmMain), "Fehler " & vbNewLine & ex.Message, ex)
        End Try

    End Sub
    ''' <summary>
    ''' After a yes, every open item with berid 230 has its bearbeiter and verantwortung rebuilt
    ''' without repeated or empty entries, keeping the order of first occurrence.
    ''' </summary>
    Private Sub LROOEBereinigungBearbeiterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LROOEBereinigungBearbeiterToolStripMenuItem.Click, DRARALIOBereinigungBearbeiterToolStripMenuItem.Click
        Try
            If MsgBox("Bearbeiter/Verantwortung werden bereinigt wenn es mehrfche Einträge beim Bearbeiter/Verantwortlichen gibt", vbYesNo) = vbYes Then
                Dim sqlstr As String = "select * from t_umw_items where berid=230" & vbCrLf
                sqlstr &= "and status is null order by catalogid" & vbCrLf
                Dim dt As DataTable = p_ds.RunQuery(sqlstr)
                For Each row As DataRow In dt.Rows
                    Dim pnrs() As String = row("bearbeiter").ToString.Split(";")
                    Dim pnrlist As New List(Of String)
                    ' Each kept entry is followed by ";", e.g. "5;7;5" becomes "5;7;". A list with
                    ' no entries, including a null column, is written back as an empty string.
                    Dim newpnrs As String = ""
                    For Each pnr In pnrs
                        If Not pnrlist.Contains(pnr) AndAlso pnr <> String.Empty Then
                            newpnrs = newpnrs & pnr & ";"
                            pnrlist.Add(pnr)
                        End If
                    Next

                    Dim vpnrs() As String = row("verantwortung").ToString.Split(";")
                    Dim vpnrlist As New List(Of String)
                    Dim newvpnrs As String = ""
                    For Each vpnr In vpnrs
                        If Not vpnrlist.Contains(vpnr) AndAlso vpnr <> String.Empty Then
                            newvpnrs = newvpnrs & vpnr & ";"
                            vpnrlist.Add(vpnr)
                        End If
                    Next

                    ' Every selected row is written back by its autoid, even when nothing changed.
                    Dim updatestr As String = "update t_umw_items set bearbeiter='" & newpnrs.Replace("'", "''") & "', verantwortung='" & newvpnrs.Replace("'", "''") & "' where autoid=" & row("autoid")
                    m_datasource.ExcecuteNonQuery(updatestr)

                Next
                MsgBox("Update der Personen erfolgreich", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(UwmMain), "Fehler bei der Bearbeiterbereinigung " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reports without changing data: for each open definition with berid 200, its open items are
    ''' checked for person numbers repeated within bearbeiter or within verantwortung.
    ''' </summary>
    Private Sub UeberpruefungDoppelterEintraegeBearbeiterUndVerantwortungToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UeberpruefungDoppelterEintraegeBearbeiterUndVerantwortungToolStripMenuItem.Click
        Try
            If MsgBox("Wollen Sie die Daten überprüfgen(mehrfache Einträge beim Bearbeiter/Verantwortung)", vbYesNo + vbQuestion) = vbYes Then
                ' reportText gets one "Katalogid" line for each definition, even when none of its
                ' items has a repeat.
                Dim reportText As String = ""
                Dim sqlstr As String = "select * from t_umw_definitionen where status is null and berid=200"
                Dim dt As DataTable = m_datasource.RunQuery(sqlstr)
                For Each row As DataRow In dt.Rows
                    Dim itemQuery As String = "select * from t_umw_items where status is null and catalogid =" & row("autoid")
                    Dim dtItem As DataTable = m_datasource.RunQuery(itemQuery)
                    reportText &= "Katalogid: " & row("autoid") & vbCrLf

                    For Each itemRow As DataRow In dtItem.Rows
                        Dim pnrs() As String = itemRow("bearbeiter").ToString.Split(";")
                        Dim pnrlist As New List(Of String)
                        For Each pnr In pnrs
                            ' Empty parts are compared too, so a list such as "5;;7;" is reported
                            ' with an empty number, because its two empty parts count as a repeat.
                            If pnrlist.Contains(pnr) Then
                                reportText &= "ItemBerarbeiter " & itemRow("autoid") & " PNR:doppelt " & pnr & vbCrLf
                            Else
                                pnrlist.Add(pnr)
                            End If

                        Next

                        Dim vpnrs() As String = itemRow("verantwortung").ToString.Split(";")
                        Dim vpnrlist As New List(Of String)
                        For Each vpnr In vpnrs
                            If vpnrlist.Contains(vpnr) Then
                                reportText &= "ItemVerantwortung " & itemRow("autoid") & " PNR:doppelt " & vpnr & vbCrLf
                            Else
                                vpnrlist.Add(vpnr)
                            End If

                        Next
                    Next
                Next
                ' The report leaves the program only through SetText; the message that follows
                ' tells the user it is on the clipboard.
                SetText(reportText)
                MsgBox("Daten wurden in die Zwischenablage gespeichert")
            End If

        Catch ex As Exception
            LogHandler.ShowError(GetType(UwmMain), "Fehler bei der Überprüfung " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' After a yes, two passes run. The first inserts one item into catalogue 265 for each
    ''' obligation not yet imported, and the second merges site IDs into the imported items.
    ''' </summary>
    Private Sub LORVEMEXImportRechtsregisterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LORVEMEXImportRechtsregisterToolStripMenuItem.Click, PVAImportRechtsregisterToolStripMenuItem.Click
        Try
            If MsgBox("wollen sie die LORVEMEX Daten updaten?", vbYesNo) = vbYes Then
                Dim sqlstr As String = ""

                ' paragraph joins the regulation number and the obligation number with a CR LF.
                ' The upper group is matched by Rechtsgebiet name and the lower group by
                ' Kurztitel, both within catalogue 265.
                sqlstr &= "select distinct pf.Alt_ID,pf.Alt_IDGesetz,reg.Rechtsgebiet,reg.Kurztitel as RegKurz, pf.Kurztitel,reg.Nummer + CHAR(13) + CHAR(10) + pf.Nummer as paragraph,pf.Pflichtentext,pf.Erklaerung,oGrp.Name as Ogrpname, oGrp.AutoID as ogrpid,uGrp.Name as Ugrpname, uGrp.AutoID as ugrpid" & vbCrLf
                sqlstr &= " from T_PVADW_REG_PFLICHTEN pf" & vbCrLf
                sqlstr &= " left join T_PVADW_REG_REGELWERKE reg on pf.Alt_IDGesetz = reg.Alt_ID" & vbCrLf
                sqlstr &= " left join T_UMW_GRUPPEN oGrp on oGrp.Name = reg.Rechtsgebiet and ogrp.berid = 110 and ogrp.CatalogID = 265" & vbCrLf
                sqlstr &= " left join T_UMW_GRUPPEN uGrp on uGrp.Name = reg.Kurztitel  and ugrp.berid = 120 and ugrp.CatalogID = 265" & vbCrLf
                ' Obligations whose Alt_ID is already stored as EXT_ID are left out, so a rerun
                ' inserts only new ones.
                sqlstr &= "where pf.Alt_ID not  in (select EXT_ID from T_UMW_ITEMS where CatalogIDRef= 265 and not ext_id is null)" & vbCrLf
                ' Rows without an upper group are dropped; a missing lower group still imports,
                ' with a null ugrpid.
                sqlstr &= "and oGrp.AutoID is not null" & vbCrLf
                ' Sorting by upper group keeps each group's rows together, so the counter in the
                ' loop restarts once per group instead of at every change.
                sqlstr &= "order by  ogrp.AutoID" & vbCrLf

                Dim sort As Integer = 1
                Dim lastOgrpid As Integer = 0
                Dim dt As DataTable = m_datasource.RunQuery(sqlstr)
                For Each row As DataRow In dt.Rows

                    ' lastOgrpid starts at 0, so the first row always resets sort. Sort counts
                    ' 1, 2, 3 within an upper group and restarts at 1 for the next, e.g.
                    ' groups A, A, B give 1, 2, 1.
                    If lastOgrpid <> row("ogrpid") Then
                        sort = 1
                    End If

                    ' A fresh manager is built for each row, and sort fills both Sortierung and
                    ' nr.
                    Dim im As New InsertUpateManager(m_datasource, "t_Umw_items")
                    im.AddDataParameter("catalogid", 265)
                    im.AddDataParameter("catalogOid", row("ogrpid"))
                    im.AddDataParameter("catalogUid", row("ugrpid"))
                    im.AddDataParameter("berid", 130)
                    im.AddDataParameter("Sortierung", sort)
                    im.AddDataParameter("catalogidref", 265)
                    im.AddDataParameter("paragraph", row("paragraph"))
                    im.AddDataParameter("relevanteverpflichtung", row("Pflichtentext"))
                    im.AddDataParameter("nr", sort)
                    im.AddDataParameter("VerpflichtungWie", row("erklaerung"))
                    im.AddDataParameter("freigegeben", 1)
                    im.AddDataParameter("ext_id", row("alt_id"))
                    im.AddDataParameter("cruid", 509)
                    im.AddDataParameter("crdat", Now)
                    im.PerformInsert()
                    ' sort and lastOgrpid are updated only after the insert, so the next row
                    ' compares against this row's group.
                    sort = sort + 1
                    lastOgrpid = row("ogrpid")
                Next

                ' The table variable maps pf.LiegName to a site ID. It is declared and queried in
                ' one batch because a table variable exists only within its batch.
                sqlstr = "declare @tab table(liegid nvarchar(20),Liegname  nvarchar(100))" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001431','Pensionsversicherungsanstalt SKA Hochegg')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001651','Pensionsversicherungsanstalt SKA Alland')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001421','Pensionsversicherungsanstalt SKA Felbring')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001441','Pensionsversicherungsanstalt SKA Bad Tatzmannsdorf')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001471','Pensionsversicherungsanstalt SKA Bad Hofgastein')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001451','Pensionsversicherungsanstalt SKA Aflenz')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001581','Pensionsversicherungsanstalt SKA Bad Schallerbach')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001411','Pensionsversicherungsanstalt SKA St. Radegund')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001481','Pensionsversicherungsanstalt SKA Großgmain')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001541','Pensionsversicherungsanstalt SKA Saalfelden')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001531','Pensionsversicherungsanstalt SKA Laab im Walde')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001509','Pensionsversicherungsanstalt SKA Bad Aussee')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001521','Pensionsversicherungsanstalt SKA Bad Ischl')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001551','Pensionsversicherungsanstalt SKA Gröbming')" & vbCrLf
                sqlstr &= "insert into @tab(liegid,Liegname) values ('001561','Pensionsversicherungsanstalt SKA Weyer')" & vbCrLf

                ' All obligations are returned, not only those inserted above; a LiegName not
                ' found in the table gives a null liegid.
                sqlstr &= "select lieg.LIEGID, pf.*,reg.*" & vbCrLf
                sqlstr &= " from T_PVADW_REG_PFLICHTEN pf" & vbCrLf
                sqlstr &= " left join T_PVADW_REG_REGELWERKE reg on pf.Alt_IDGesetz = reg.Alt_ID" & vbCrLf
                sqlstr &= " left join @tab lieg on lieg.Liegname = pf.LiegName" & vbCrLf

                Dim sdt As DataTable = m_datasource.RunQuery(sqlstr)
                For Each row As DataRow In sdt.Rows
                    ' The item is found through the ext_id written in the first pass, so an
                    ' obligation that was never imported finds no item and is skipped.
                    Dim sqlstr1 As String = "select * from t_umw_items where catalogidref = 265 and ext_id = " & row("alt_id")
                    Dim dt1 As DataTable = m_datasource.RunQuery(sqlstr1)
                    If dt1.Rows.Count > 0 Then
                        Dim updateStr As String = ""
                        ' A site ID is appended comma-separated to those already stored, e.g.
                        ' "001431" plus "001651" gives "001431,001651". The item is read again
                        ' for every row, so several site rows of one obligation add up. A site
                        ' already stored, or none, leaves the item as it is.
                        If Not IsDBNull(row("liegid")) Then
                            If IsDBNull(dt1.Rows(0)("liegid")) Then
                                updateStr = row("liegid")
                            ElseIf Not dt1.Rows(0)("liegid").ToString.Split(","c).Contains(row("liegid")) Then
                                updateStr = dt1.Rows(0)("liegid") & "," & row("liegid")
                            End If
                        Else
                        End If


                        ' The update matches on ext_id and catalogidref, so it hits every item
                        ' with that ext_id, while the merge above reads only the first one.
                        If updateStr <> String.Empty Then
                            Dim im As New InsertUpateManager(m_datasource, "t_umw_items")
                            im.AddDataParameter("liegid", updateStr)
                            im.AddWhereParameter("ext_id", row("alt_id"))
                            im.AddWhereParameter("catalogidref", 265)
                            im.PerformUpdate()
                        End If
                    End If
                Next

                ' This message appears only after both passes; an error in the second pass leaves
                ' the inserts of the first in place.
                MsgBox("Durch")
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(UwmMain), "Fehler beim Udpate der Daten" & vbTab & " " & vbNewLine & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The person update itself is done by UpdateDerPersonenZuEinerLiegenschaft; this handler adds
    ''' only the confirmation and the error message.
    ''' </summary>
    Private Sub DatenAktualisierenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DatenAktualisierenToolStripMenuItem.Click
        Try
            If MsgBox("Wollen Sie die Personen für den selektierten Umweltkatalog" & vbCrLf & " und für die selektierten Liegenschaften aktualisieren?", vbYesNo + vbQuestion) = vbYes Then

                UpdateDerPersonenZuEinerLiegenschaft()
            End If

        Catch ex As Exception
            LogHandler.ShowError(GetType(UwmMain), "Fehler beim Aktualisieren der Virtuellen Personen Autom. Anlage " & vbNewLine & ex.Message, ex)
        End Try

    End Sub

End Class
