' Two context-menu handlers on the main form that read and change environmental-register records
' through m_datasource. The first reconciles open items of area 230 for the properties ticked in
' dgInv against their acknowledgements. It sets or clears each item's completion date, review flag
' and acknowledged flag. The second rewrites the object types of an old catalog's items, then
' creates one new definition per definition that refers to catalog 71. It copies the old items
' under each new definition for every group and location pair. Each change runs as its own
' statement, so an exception stops the work with earlier statements already applied.
Imports TORTERIO.Resources
Imports TORTERIO.TORTERIO_DataGridView
Imports TORTERIO.TORTERIO_DataGridViewManager
Imports TORTERIO.DataGridViewColumns
Imports TORTERIO.XMLStructure
Imports TORTERIO.Utilites
Imports CommonUIControls

Imports System.Data.Odbc
Imports TORTERIO.TORTERIO_DataGridView.Columns.TORTERIO_CheckBoxColumn
Imports TORTERIO.BLL
Imports TORTERIO.TORTERIO_DataGridView.Columns.TORTERIO_DataGridViewHTMLAnchorColumn
Imports TORTERIO.TORTERIO_DataGridView.Columns.TORTERIO_ButtonColumn
Imports TORTERIO.TORTERIO_DataGridView.Columns.TORTERIO_VersionColumn
Imports TORTERIO.TORTERIO_DataGridView.Columns.TORTERIO_ComboBoxColumn
Partial Public Class UwmMain

#Region "Vorbereitung Tool 18042011"

    Private Sub cmsKorrQuittierung_Click(sender As Object, e As EventArgs) Handles cmsKorrQuittierung.Click
        Try
            If MsgBox("Daten werden in der T_UMW_ITEMS abgeschlossen, wenn die anzahl der bearbeiter und der einträge in der t_uwm_items_quittiert übereinstimmt ", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                Dim sql As String
                sql = ""

                Dim Liegenschaften As String
                Liegenschaften = ""


                ' Collects the inventory numbers of rows whose colSelected is 1 into a quoted list
                ' for the SQL IN clause. Doubling single quotes keeps a number with an apostrophe
                ' inside its literal: rows A1 and B'2 give 'A1','B''2', before the trailing comma
                ' is trimmed.
                For Each dgrow As DataGridViewRow In dgInv.Rows
                    If dgrow.Cells("colSelected").Value = 1 Then
                        Liegenschaften = Liegenschaften & "'" & Convert.ToString(dgrow.Cells("colInventarnr").Value).Replace("'", "''") & "',"
                    End If
                Next
                Liegenschaften = Liegenschaften.TrimEnd(",")

                ' With no row ticked the list stays empty and the user only gets the "no property"
                ' message, with no query run.
                If Liegenschaften <> String.Empty Then
                    Dim outtext As String
                    outtext = ""

                    ' Takes items of area 230 whose definition belongs to a selected property and
                    ' whose status is null; items with any status are left as they are.
                    sql = "select * from t_umw_items where berid=" & 230 & vbCrLf
                    sql &= "and catalogid in (select autoid from t_umw_definitionen where liegid in(" & Liegenschaften & "))" & vbCrLf
                    sql &= "and status is null"
                    Dim dt As DataTable = m_datasource.RunQuery(sql)
                    For Each dr As DataRow In dt.Rows
                        ' Empty entries are dropped, so trailing or doubled separators are not
                        ' counted: "11;;22;" gives two editors.
                        Dim arrBearb As String() = dr("Bearbeiter").ToString().Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                        Dim bearbcount As Integer = arrBearb.Length
                        ' Distinct personnel numbers, so a person who acknowledged several times
                        ' counts once.
                        sql = "select distinct pnr from t_umw_items_quittiert where itemautoid=" & dr("autoid")
                        Dim qdt As DataTable = m_datasource.RunQuery(sql)

                        ' Only the counts are compared, not which persons acknowledged. Editors
                        ' "11;22" with acknowledgements from 11 and 33 give 2 = 2, and the item
                        ' counts as complete. An item with no editors always takes the else
                        ' branch.
                        If bearbcount > 0 AndAlso qdt.Rows.Count = bearbcount Then
                            ' outtext gathers one result line per item and is copied to the
                            ' clipboard when the loop ends.
                            outtext &= "Alle Quittiert für itemautoid=" & dr("autoid") & vbCrLf
                            '    Abgeschlossen ISset durchgeführt

                            If IsDBNull(dr("durchgefuehrt")) OrElse dr("durchgefuehrt") = String.Empty Then
                                ' Descending autoid puts the latest acknowledgement in row 0, and
                                ' its crdat becomes the completion date. At least one row exists
                                ' here because the count matched a positive editor count.
                                sql = "select * from t_umw_items_quittiert where itemautoid=" & dr("autoid") & "  order by autoid desc"
                                Dim tDt As DataTable = m_datasource.RunQuery(sql)
                                ' letzte quittierung als durchgeführt
                                Dim tDate As Date = CDate(tDt.Rows(0)("crdat"))
                                ' Builds a yyyyMMdd string by left-padding month and day: month 3
                                ' and day 5 become 03 and 05 after the four-digit year.
                                sql = "update t_umw_items set durchgefuehrt='" & tDate.Year & Strings.Right("00" & tDate.Month, 2) & Strings.Right("00" & tDate.Day, 2) & "' where autoid=" & dr("autoid")
                                ' Every update is first written to the log with its SQL text and a
                                ' reason, then executed.
                                FMUmweltLayer.InsertLogSQL(m_datasource, ProvidedName, "", "wenn alle mitarbeiter quittiert haben", sql)
                                m_datasource.ExcecuteNonQuery(sql)
                            End If
                            ' Each flag is written only when it differs from the target value, so
                            ' a second run on the same data issues no updates and no log entries.
                            If IsDBNull(dr("ueberpruefungAbgeschlossen")) OrElse dr("ueberpruefungAbgeschlossen") <> "Ja" Then
                                sql = "update t_umw_items set ueberpruefungAbgeschlossen='Ja' where autoid=" & dr("autoid")
                                FMUmweltLayer.InsertLogSQL(m_datasource, ProvidedName, "", "wenn alle mitarbeiter quittiert haben", sql)
                                m_datasource.ExcecuteNonQuery(sql)
                            End If
                            If IsDBNull(dr("quittiert")) OrElse dr("quittiert") = False Then
                                '21042011 correction
                                sql = "update t_umw_items set quittiert='1' where autoid=" & dr("autoid")
                                FMUmweltLayer.InsertLogSQL(m_datasource, ProvidedName, "", "wenn alle mitarbeiter quittiert haben", sql)
                                m_datasource.ExcecuteNonQuery(sql)
                            End If
                        Else
                            ' The reverse case reopens the item: the date, review flag and
                            ' acknowledged flag are each cleared only where currently set.
                            outtext &= "NICHT Alle Quittiert für itemautoid=" & dr("autoid") & vbCrLf
                            'wenn nicht durchgeführt  - deleteen
                            If Not IsDBNull(dr("durchgefuehrt")) AndAlso dr("durchgefuehrt") <> String.Empty Then
                                sql = "update t_umw_items set durchgefuehrt='' where autoid=" & dr("autoid")
                                FMUmweltLayer.InsertLogSQL(m_datasource, ProvidedName, "", "wenn nicht alle mitarbeiter quittiert haben", sql)
                                m_datasource.ExcecuteNonQuery(sql)
                            End If
                            If Not IsDBNull(dr("ueberpruefungAbgeschlossen")) AndAlso dr("ueberpruefungAbgeschlossen") = "Ja" Then
                                sql = "update t_umw_items set ueberpruefungAbgeschlossen='' where autoid=" & dr("autoid")
                                FMUmweltLayer.InsertLogSQL(m_datasource, ProvidedName, "", "wenn nicht alle mitarbeiter quittiert haben", sql)
                                m_datasource.ExcecuteNonQuery(sql)
                            End If
                            If Not IsDBNull(dr("quittiert")) AndAlso CBool(dr("quittiert")) Then
                                '21042011 correction
                                sql = "update t_umw_items set quittiert='0' where autoid=" & dr("autoid")
                                FMUmweltLayer.InsertLogSQL(m_datasource, ProvidedName, "", "wenn nicht alle mitarbeiter quittiert haben", sql)
                                m_datasource.ExcecuteNonQuery(sql)
                            End If
                        End If
                    Next
                    ' The per-item report goes to the clipboard, so the user can paste which items
                    ' were judged complete.
                    TORTERIO.Utilites.Clipboard.SetText(outtext)
                    MsgBox("Abgleich durchgeführt", MsgBoxStyle.Information)

                Else
                    MsgBox("Keine Liegenschaft ausgewählt", MsgBoxStyle.Information)
                End If
            End If

        Catch ex As Exception
            ' The error is shown and logged; updates already executed for earlier items stay in
            ' the database.
            MsgBox(ex.Message)
            TORTERIO.LogHandler.LogError(GetType(UwmMain), "Fehler beim Bereinigen", ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Copies the items of catalog 262 (area 130) under new definitions, one per definition that
    ''' references catalog 71, for every pairing of group 1056 with its child groups.
    ''' </summary>
    Private Sub cmsImportRechtsreg2011_Click(sender As Object, e As EventArgs) Handles cmsImportRechtsreg2011.Click
        Try
            Dim sql As String
            sql = ""
            ' catIDOld is both the catalog whose items are read and the catalogidref stored on
            ' each new definition and item.
            Dim catIDOld As Integer = 262
            Dim gparentoid As Integer = 1056

            ' The same object-type list is written into every new item further down; both literals
            ' must be changed together to stay equal.
            sql = "update t_umw_items set objekttyp='Agrarbezirksbehörde,Amtsgebäude,Bauhof,Berufsschule,Betriebswerkstätte,Bezirkshauptmannschaft,Bildungszentrum,Denkmäler und Gedenkstätten,Gästehäuser,Güterwegmeisterei,Jugend- u. Kinder-Heim, Jugendherberge,Kfz-Prüfstellen,Krankenanstalt,Kultur - sonstiges,Kunst, Kultur,Landes- u. Sonderausstellungen,Landesgesellschaften,Landesgüter,Landw. Berufs- und Fachschule,Musikschule,Öffentliche Erholungsanlagen,Oö Landesmuseen,Pflege- und Betreuungszentrum,Schulungsliegenschaft,Sonderschulen,Sonstiges,Sportstätten,Straßenmeisterei,Technische Fachschulen,Unbebaute Grundstücke,Wohnhaus'" & vbCrLf
            sql &= "where berid=130 and catalogid=" & catIDOld
            m_datasource.ExcecuteNonQuery(sql)
            'gruppen selectieren
            sql = "select * from t_umw_gruppen where  autoid=" & gparentoid
            ' dtGruppen holds at most the one group with autoid 1056; dtStandorte holds the groups
            ' whose ogrpid points to it. If either is empty, definitions are still inserted but no
            ' items are copied.
            Dim dtGruppen As DataTable = m_datasource.RunQuery(sql)
            sql = "select * from t_umw_gruppen where ogrpid=" & gparentoid
            Dim dtStandorte As DataTable = m_datasource.RunQuery(sql)

            'Rechtsregister

            Dim catIDSource As Integer = 71
            ' Each definition referencing catalog 71 produces one new area-200 definition that
            ' keeps its sortierung, liegid, visibility, people lists and footers.
            sql = "select * from t_umw_definitionen where  catalogidref = " & catIDSource
            Dim dt As DataTable = m_datasource.RunQuery(sql)

            For Each dr As DataRow In dt.Rows
                'insert definitionen
                Dim im As InsertUpateManager = New InsertUpateManager(m_datasource, "T_umw_definitionen")
                im.AddDataParameter("berid", 200)
                im.AddDataParameter("name", "Allg. ABFALL-Rechtsregister - 2011 ")
                im.AddDataParameter("beschreibung", "Abfall-Rechtsregister - 2011")
                im.AddDataParameter("catalogidref", catIDOld)
                im.AddDataParameter("sortierung", dr("sortierung"))
                im.AddDataParameter("liegid", dr("liegid"))
                im.AddDataParameter("oeffentlich", dr("oeffentlich"))
                im.AddDataParameter("responsibles", dr("responsibles"))
                im.AddDataParameter("administrators", dr("administrators"))
                im.AddDataParameter("footers", dr("footers"))
                ' Check dates are stored as fixed strings, the same for every new definition.
                im.AddDataParameter("lastcheck", "01.07.2011")
                im.AddDataParameter("nextcheck", "01.07.2012")


                im.AddDataParameter("cruid", DRARALIOSecurityProvider.CurrentUser.ID)
                im.AddDataParameter("crdat", Now)
                im.PerformInsert()

                'kategorie neue id selectieren
                Dim cSql As String = "select max(autoid) as newcatid from t_umw_definitionen"
                Dim cDt As DataTable = m_datasource.RunQuery(cSql)
                Dim newCatId As Integer = CInt(cDt.Rows(0)("newcatid"))

                'gruppen selctieren
                For Each drg As DataRow In dtGruppen.Rows
                    For Each standOrt As DataRow In dtStandorte.Rows


                        'prüfen ob standort schon exists
                        sql = "select * from t_umw_items where berid=130 and catalogid=" & catIDOld & vbCrLf
                        sql &= "and catalogOid=" & drg("autoid") & " and cataloguid= " & standOrt("autoid")
                        Dim itdt As DataTable = m_datasource.RunQuery(sql)

                        'letzte Prüfung Dez.2010

                        sql = "select * from t_umw_items where berid=230 and catalogid=" & dr("autoid")
                        Dim itdtlast As DataTable = m_datasource.RunQuery(sql)
                        Dim verantwortung As String = ""
                        Dim bearbeiter As String = ""

                        For Each dritlast As DataRow In itdtlast.Rows

                            ' The first non-empty value that contains neither of the two fixed
                            ' numbers is kept; later rows cannot replace it. Rows containing
                            ' either number are skipped, so both results may stay empty.
                            If verantwortung = String.Empty AndAlso dritlast("verantwortung").ToString <> String.Empty Then
                                If Not dritlast("verantwortung").ToString.Contains("0480819") Then
                                    If Not dritlast("verantwortung").ToString.Contains("0333557") Then
                                        verantwortung = dritlast("Verantwortung")
                                    End If
                                End If
                            End If

                            If bearbeiter = String.Empty AndAlso dritlast("bearbeiter").ToString <> String.Empty Then

                                If Not dritlast("bearbeiter").ToString.Contains("0480819") Then
                                    If Not dritlast("bearbeiter").ToString.Contains("0333557") Then
                                        bearbeiter = dritlast("bearbeiter")
                                    End If
                                End If

                            End If

                        Next
                        ' The values read from the first earlier item are overwritten at once, so
                        ' every new item gets the same fixed termin and erinnerung.
                        Dim term As String = If(itdtlast.Rows.Count > 0, itdtlast.Rows(0)("termin").ToString, "")
                        Dim erinnerung As String = If(itdtlast.Rows.Count > 0, itdtlast.Rows(0)("erinnerung").ToString, "")
                        term = "20111231"
                        erinnerung = "20110930"

                        For Each ritold As DataRow In itdt.Rows
                            'insert items new catid
                            Dim iim As InsertUpateManager = New InsertUpateManager(m_datasource, "t_umw_items")
                            iim.AddDataParameter("catalogid", newCatId)
                            iim.AddDataParameter("catalogOid", drg("autoid"))
                            iim.AddDataParameter("catalogUID", standOrt("autoid"))
                            iim.AddDataParameter("berid", 230)
                            iim.AddDataParameter("liegid", ritold("liegid"))
                            iim.AddDataParameter("sortierung", ritold("sortierung"))
                            ' itemidref links each copy to the item it came from, and catalogidref
                            ' to the old catalog.
                            iim.AddDataParameter("itemidref", ritold("autoid"))
                            iim.AddDataParameter("catalogidref", catIDOld)
                            iim.AddDataParameter("paragraph", ritold("paragraph"))
                            iim.AddDataParameter("relevanteVerpflichtung", ritold("relevanteVerpflichtung"))
                            iim.AddDataParameter("nr", ritold("nr"))
                            iim.AddDataParameter("verpflichtungWie", ritold("verpflichtungWie"))
                            iim.AddDataParameter("verantwortungsbemerkung", ritold("verantwortungsbemerkung"))
                            ' When the remark contains "Dienststelle", the carried-over value is
                            ' appended directly to the old one with no separator added: "A;" and
                            ' "B;" give "A;B;". An empty old value yields just the carried-over
                            ' value.
                            If ritold("verantwortungsbemerkung").ToString.Contains("Dienststelle") Then
                                'bearbeiter und verantwortung nicht übernehmen sondern neu einsetzen
                                If ritold("verantwortung").ToString <> String.Empty Then
                                    iim.AddDataParameter("verantwortung", ritold("Verantwortung") & verantwortung)
                                Else
                                    iim.AddDataParameter("verantwortung", verantwortung)
                                End If


                                If ritold("Bearbeiter").ToString <> String.Empty Then
                                    iim.AddDataParameter("bearbeiter", ritold("Bearbeiter") & bearbeiter)
                                Else
                                    iim.AddDataParameter("bearbeiter", bearbeiter)
                                End If

                            Else
                                ' Other items keep their own responsible person and editor
                                ' unchanged.
                                iim.AddDataParameter("verantwortung", ritold("verantwortung"))
                                iim.AddDataParameter("bearbeiter", ritold("bearbeiter"))
                            End If

                            iim.AddDataParameter("termin", term)
                            iim.AddDataParameter("erinnerung", erinnerung)
                            iim.AddDataParameter("objekttyp", "Agrarbezirksbehörde,Amtsgebäude,Bauhof,Berufsschule,Betriebswerkstätte,Bezirkshauptmannschaft,Bildungszentrum,Denkmäler und Gedenkstätten,Gästehäuser,Güterwegmeisterei,Jugend- u. Kinder-Heim, Jugendherberge,Kfz-Prüfstellen,Krankenanstalt,Kultur - sonstiges,Kunst, Kultur,Landes- u. Sonderausstellungen,Landesgesellschaften,Landesgüter,Landw. Berufs- und Fachschule,Musikschule,Öffentliche Erholungsanlagen,Oö Landesmuseen,Pflege- und Betreuungszentrum,Schulungsliegenschaft,Sonderschulen,Sonstiges,Sportstätten,Straßenmeisterei,Technische Fachschulen,Unbebaute Grundstücke,Wohnhaus")

                            iim.AddDataParameter("freigegeben", ritold("freigegeben"))
                            iim.PerformInsert()
                        Next

                    Next

                Next


            Next


            ' Only a completion notice is shown; on an exception ShowError reports it, and inserts
            ' made so far remain.
            MsgBox("durch")
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(UwmMain), "Fehler " & ex.Message, ex)
        End Try

    End Sub

End Class
