' Windows Forms dialog that creates a new yearly Rechtsregister for m_rkvID from a chosen
' definition and fills it with items. On load it binds the definitions, a year picker, the
' register's existing Rechtsregister as comparison choices and six option combos that offer "Von
' der Definition" (ID 1) or "Vom Rechtsregister" (ID 2). Saving inserts the register. With a
' comparison register, it then copies each matching definition item, takes fields from the
' comparison item where an option is 2, stores reminder dates and fills a rights grid. Without
' one, it rewrites the person lists of the created items through the automatic virtual-person
' tables. An optional pass then adds Anlagen assignments that the new register still lacks.
Imports TORTERIO.XMLStructure
Imports TORTERIO.BLL
Imports TORTERIO.OE.Secure
Imports TORTERIO.PlugInLib
Imports TORTERIO.BLL.PM.Parameters

''' <summary>
''' Constructor arguments are kept in fields; the Load handler and cmdSave_Click read them later, so
''' the form only works when built through this constructor.
''' </summary>
Public Class FneueRechtsregisterZuweisung100

    Private m_datasource As TORTERIODataSource
    ''' <summary>
    ''' Identifier of the register being extended. The save code uses its first six characters as
    ''' lieg_id and, when it is longer than six characters, the three characters from index 7 as
    ''' obj_id. The character at index 6 is skipped.
    ''' </summary>
    Private m_rkvID As String
    ''' <summary>
    ''' User ID read once at construction from LROOESecurityProvider. It is passed to the register
    ''' insert, the Anlagen insert and UpdateItemRightsLieg, while HandleTerminEvent gets the user
    ''' from PlugInManager instead.
    ''' </summary>
    Private m_uid As Integer
    ''' <summary>
    ''' Used only at load: when greater than zero, it preselects this comparison register together
    ''' with m_CatalogIDRef as the definition.
    ''' </summary>
    Private m_CatalogID As Integer
    Private m_CatalogIDRef As Integer
    ''' <summary>
    ''' Security policy handed to each CatalogRightsGrid created in FillRightsGrid; nothing else
    ''' reads it.
    ''' </summary>
    Private m_sec As LROOESecurityPolicy

    Public Sub New(ds As TORTERIODataSource, rkvid As String, CatalogID As Integer, CatalogIDRef As Integer, sec As LROOESecurityPolicy)
        InitializeComponent()

        Me.m_datasource = ds
        Me.m_rkvID = rkvid
        ' The current user is captured here, so a user change after the form is opened does not
        ' affect what is saved.
        Me.m_uid = LROOESecurityProvider.CurrentUser.ID
        Me.m_CatalogID = CatalogID
        Me.m_CatalogIDRef = CatalogIDRef
        Me.m_sec = sec

    End Sub

    ''' <summary>
    ''' Binds every list before any selection is made. The preselection at the end needs the
    ''' comparison and definition lists already bound, otherwise SelectedValue has no rows to match.
    ''' Any exception shows a message and closes the form.
    ''' </summary>
    Private Sub FneueRechtsregisterZuweisung_Load() Handles Me.Load
        Try

            'Rechtsregisterdefinitionen
            Dim dtAlleRechtsregister As DataTable = FMUmweltRechtsregisterLayer.SelectRechtsregisterRef(Me.m_datasource)
            
            cbRechtsregisterdef.DisplayMember = "Name"
            cbRechtsregisterdef.ValueMember = "idn"
            ' DisplayMember and ValueMember are set before DataSource, so the list binds with the
            ' right columns in a single step; cmdSave_Click later uses SelectedValue as the
            ' definition catalog id and Text as part of the new register name.
            cbRechtsregisterdef.DataSource = dtAlleRechtsregister


            LoadNumericUpdown()

            LoadIndividuelleTexte()

            'Vergleichsregister
            Dim DT As DataTable = FMUmweltRechtsregisterLayer.SelectRechtsregisterIns(Me.m_datasource, Me.m_rkvID)
            ' Adds the "keinen Vergleich" row to the comparison list. In cmdSave_Click, a value of
            ' -1 or no selection takes the branch without a comparison register.
            FMCommon.InsertLeerzeileToDatatable(DT, "autoid", "name", "keinen Vergleich")

            cmbVergleichsregister.DisplayMember = "name"
            cmbVergleichsregister.ValueMember = "autoid"
            cmbVergleichsregister.DataSource = DT


            ' Gives each of the six option combos its own two-row table; their initial selection
            ' is the first row, ID 1.
            LoadCombos()

            ' Only a positive m_CatalogID triggers preselection; zero or a negative value keeps
            ' the combos at their first rows.
            If m_CatalogID > 0 Then
                Me.cmbVergleichsregister.SelectedValue = m_CatalogID
                Me.cbRechtsregisterdef.SelectedValue = Me.m_CatalogIDRef
            End If

        Catch ex As Exception
            ' A failure anywhere in loading closes the dialog, so the save code never runs on
            ' partly bound lists.
            MsgBox("Fehler beim Laden. " & ex.Message)
            Me.Close()
        End Try
    End Sub

    Private Sub LoadNumericUpdown()
        Try

            ' Minimum and Maximum are set before Value, so the current year always falls inside
            ' the range, which runs from ten years back to ten years ahead. Exceptions here are
            ' swallowed and the picker keeps its designer values.
            Me.numJahr.Minimum = Now.Year - 10
            Me.numJahr.Maximum = Now.Year + 10
            Me.numJahr.Value = Now.Year
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoadIndividuelleTexte()
        Try
            ' Builds the window title and both labels from UwmMain.p_Rechtsregister. "definition"
            ' follows the term without a space, so whatever p_Rechtsregister holds forms one word
            ' with it.
            Me.Text = "Neue " & UwmMain.p_Rechtsregister & "definition anlegen"

            Me.Label1.Text = "Übersicht der " & UwmMain.p_Rechtsregister
            Me.Label2.Text = "vorhandene " & UwmMain.p_Rechtsregister

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(UwmMain), "Fehler beim Setzen der Texte " & ex.Message, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Fills all six option combos; the first exception stops the remaining ones and is shown
    ''' through LogHandler.
    ''' </summary>
    Private Sub LoadCombos()
        Try
            LoadCombodaten(cbVorgesetzter)
            LoadCombodaten(cbBearbeiter)
            LoadCombodaten(cbBemerkung)
            LoadCombodaten(cbWie)
            LoadCombodaten(cbErinnerung)
            LoadCombodaten(cbTermin)
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FneueRechtsregisterZuweisung100), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    Private Sub LoadCombodaten(ctr As ComboBox)
        Try
            ' A new table per call matters: if several combos were bound to one shared DataTable,
            ' WinForms would keep their selections in step through the shared currency manager.
            Dim dtab1 = New DataTable
            dtab1.Columns.Add("ID")
            dtab1.Columns.Add("Unterscheidung")


            Dim row As DataRow = dtab1.NewRow()
            row.Item("ID") = 1
            row.Item("Unterscheidung") = "Von der Definition"
            dtab1.Rows.Add(row)

            row = dtab1.NewRow()
            row.Item("ID") = 2
            row.Item("Unterscheidung") = "Vom Rechtsregister"
            dtab1.Rows.Add(row)


            ' The ID column is created without a type, so it holds strings. cmdSave_Click compares
            ' SelectedValue with the number 2 and relies on Visual Basic converting "2" for that
            ' test.
            ctr.ValueMember = "Id"
            ctr.DisplayMember = "Unterscheidung"
            ctr.DataSource = dtab1

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(FneueRechtsregisterZuweisung100), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    Private Sub Speichern()
        Try

        Catch ex As Exception
            MsgBox("Fehler beim Speichern. " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Closing goes through Schliessen, so Exit reports DialogResult.Yes to the caller even when
    ''' nothing was saved.
    ''' </summary>
    Private Sub cmdExit_Click(sender As System.Object, e As System.EventArgs) Handles cmdExit.Click
        Me.Schliessen()
    End Sub
    ''' <summary>
    ''' Inserts the new register first and exits silently if no catalog id comes back. It then
    ''' branches on whether a comparison register is selected. The Anlagen copy at the end runs
    ''' after either branch, but not after an early exit. Errors from any step are shown through
    ''' LogHandler.
    ''' </summary>
    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        Try

            Dim sqlPerson As String = ""
            Dim sqlp As String = ""
            Dim newcatalogID As Integer = 0
            ' SelectedValue is checked for Nothing first, because comparing Nothing with -1 would
            ' not select the intended branch.
            If Not cmbVergleichsregister.SelectedValue Is Nothing AndAlso cmbVergleichsregister.SelectedValue <> -1 Then
                newcatalogID = 0

                'Neuer Eintrag Rechtsregister (RW)
                If FMUmweltRechtsregisterLayer.RechtsregisterVorhanden(Me.m_datasource, Me.m_rkvID, numJahr.Value) Then
                    If MsgBox("Eintrag für dieses Jahr bereits vorhanden. Wollen Sie trotzdem erstellen? ", vbQuestion + vbYesNo) = vbYes Then
                        ' The new register name is the definition's display text, " - " and the
                        ' chosen year, so choosing definition "A" and the current year yields "A -
                        ' " followed by that year.
                        newcatalogID = FMUmweltRechtsregisterLayer.InsertRechtsregisterIns(cbRechtsregisterdef.Text & " - " & numJahr.Value, tbBeschreibung.Text, Me.m_rkvID, Me.cbRechtsregisterdef.SelectedValue, Me.m_uid, Me.m_datasource)
                    End If
                Else
                    newcatalogID = FMUmweltRechtsregisterLayer.InsertRechtsregisterIns(cbRechtsregisterdef.Text & " - " & numJahr.Value, tbBeschreibung.Text, Me.m_rkvID, Me.cbRechtsregisterdef.SelectedValue, Me.m_uid, Me.m_datasource)
                End If
                ' A zero id means nothing was created, so no items, dates or rights are written.
                If newcatalogID = 0 Then Exit Sub

                'Zuweisung Definition>Catalog (Ref)
                sqlp = "select Itemb.*,ItemC.ItemDefID as itemdefid130,itemc.sortierung as SortierungFuerAbfrage from T_UMW_ITEMS ItemB" & vbNewLine
                sqlp += "left join T_UMW_ITEMS ItemC on ItemB.ItemIDRef = ItemC.AutoID" & vbNewLine
                sqlp += "where ItemB.BerID=230 and itemc.berid = 130" & vbNewLine
                sqlp += " and itemb.catalogid=" & Me.cmbVergleichsregister.SelectedValue & vbNewLine

                'Vergleichscatalogid durch ref ersetzen
                Dim dataPunkterefCatalog As DataTable = Me.m_datasource.RunQuery(sqlp)

                'Prüfen ob schon zugewiesen 
                For Each dr As DataRow In dataPunkterefCatalog.Rows
                    ' For each comparison item, the BerID 130 item with the same ItemDefID in the
                    ' chosen definition catalog becomes the source of the new item. Comparison
                    ' items with no such definition item are skipped, so nothing is copied for
                    ' them.
                    Dim sqlRefItem As String = ""

                    sqlRefItem += "select ItemA.* " & vbNewLine
                    sqlRefItem += "from T_UMW_ITEMS as ItemA" & vbNewLine
                    sqlRefItem += " where itema.BerID=130 and ItemDefID=" & dr("itemdefid130") & "  and ItemA.CatalogIDref=" & Me.cbRechtsregisterdef.SelectedValue & vbNewLine

                    Dim dtRefItem As DataTable = Me.m_datasource.RunQuery(sqlRefItem)

                    ' Only the first matching definition item (Rows(0)) is used when several share
                    ' the ItemDefID.
                    If dtRefItem.Rows.Count > 0 Then
                        Dim drRef As DataRow = dtRefItem.Rows(0)

                        ' Builds one new BerID 230 row in the new catalog. It links to the
                        ' definition item through itemidref and catalogidref, and copies
                        ' catalogOID, catalogUID, Sortierung and the listed content fields
                        ' unchanged from the definition item.
                        Dim objInsert1 As New TORTERIO.BLL.InsertUpateManager(Me.m_datasource, "T_UMW_ITEMS")

                        objInsert1.AddDataParameter("catalogid", newcatalogID)
                        objInsert1.AddDataParameter("catalogOid", drRef("catalogOID"))
                        objInsert1.AddDataParameter("CatalogUid", drRef("catalogUID"))
                        objInsert1.AddDataParameter("berid", 230)
                        objInsert1.AddDataParameter("sortierung", drRef("Sortierung"))
                        objInsert1.AddDataParameter("itemidref", drRef("autoid"))
                        objInsert1.AddDataParameter("catalogidref", Me.cbRechtsregisterdef.SelectedValue)

                        'Zu kopierende Felder
                        objInsert1.AddDataParameter("paragraph", drRef("paragraph"))
                        objInsert1.AddDataParameter("relevanteverpflichtung", drRef("relevanteverpflichtung"))
                        objInsert1.AddDataParameter("nr", drRef("nr"))
                        objInsert1.AddDataParameter("freigegeben", drRef("freigegeben"))
                        objInsert1.AddDataParameter("FromAnlagen", drRef("fromAnlagen"))

                        'Wie wird Verpflichtung umgesetzt

                        '<VerpflichtungWie>61005#</VerpflichtungWie>
                        If Me.cbWie.SelectedValue = 2 Then

                            ' With option 2 the comparison item's value wins when it differs;
                            ' otherwise the definition value, which is equal anyway, is written.
                            ' With option 1 no VerpflichtungWie parameter is added, and the same
                            ' holds for Verantwortungsbemerkung below.
                            If Not drRef("verpflichtungWie").ToString = dr("VerpflichtungWie").ToString Then
                                objInsert1.AddDataParameter("VerpflichtungWie", dr("VerpflichtungWie"))
                            Else

                                objInsert1.AddDataParameter("VerpflichtungWie", drRef("VerpflichtungWie"))
                            End If

                        End If
                        If Me.cbBemerkung.SelectedValue = 2 Then
                            'Verantwortungsbemerkung
                            If Not drRef("Verantwortungsbemerkung").ToString = dr("Verantwortungsbemerkung").ToString Then
                                objInsert1.AddDataParameter("Verantwortungsbemerkung", dr("Verantwortungsbemerkung"))

                            Else
                                objInsert1.AddDataParameter("Verantwortungsbemerkung", drRef("Verantwortungsbemerkung"))

                            End If

                        End If
                        ' Unlike the remark fields, Verantwortung is always written. Option 2
                        ' copies it as for VerpflichtungWie; option 1 resolves each entry of the
                        ' definition item's list to real persons.
                        If Me.cbVorgesetzter.SelectedValue = 2 Then
                            'Verantwortung

                            If Not drRef("Verantwortung").ToString = dr("Verantwortung").ToString Then
                                objInsert1.AddDataParameter("Verantwortung", dr("Verantwortung"))
                            Else
                                objInsert1.AddDataParameter("Verantwortung", drRef("Verantwortung"))
                            End If
                        Else
                            'Neu nur reale Personen bei Übernahme
                            Dim objRealeS As New HashSet(Of String)
                            Dim real_ver As String = ""
                            ' Each non-empty, semicolon-separated entry is passed to
                            ' GetZuweisungRealePersonen with the shared set. The set then holds
                            ' each name only once, however many entries produce it.
                            For Each sValue As String In drRef("Verantwortung").ToString().Split(";")
                                If Not sValue = String.Empty Then
                                    Call TORTERIO.BLL.FMPersonVirtuelle.GetZuweisungRealePersonen(Me.m_datasource, sValue, True, 1, objRealeS)
                                End If
                            Next
                            For Each element As String In objRealeS
                                real_ver += element & ";"
                            Next
                            ' The joined list keeps a trailing semicolon, for example two names
                            ' become "a;b;". An empty or unresolved list is written as an empty
                            ' string.
                            objInsert1.AddDataParameter("Verantwortung", real_ver)
                        End If

                        'Bearbeiter 


                        If Me.cbBearbeiter.SelectedValue = 2 Then
                            'Bearbeiter
                            If Not drRef("Bearbeiter").ToString = dr("Bearbeiter").ToString Then
                                objInsert1.AddDataParameter("Bearbeiter", dr("Bearbeiter"))
                            Else
                                objInsert1.AddDataParameter("Bearbeiter", drRef("Bearbeiter"))
                            End If
                        Else
                            'Neu nur reale Personen bei Übernahme
                            Dim objRealeS As New HashSet(Of String)
                            Dim real_ver As String = ""
                            For Each sValue As String In drRef("Bearbeiter").ToString().Split(";")
                                If Not sValue = String.Empty Then
                                    Call TORTERIO.BLL.FMPersonVirtuelle.GetZuweisungRealePersonen(Me.m_datasource, sValue, True, 1, objRealeS)
                                End If
                            Next
                            For Each element As String In objRealeS
                                real_ver += element & ";"
                            Next
                            objInsert1.AddDataParameter("Bearbeiter", real_ver)
                        End If

                        'Termin
                        Dim terminparameter = New Termin()
                        ' Termin is only written with option 2, and the stored date is moved one
                        ' year ahead while the unshifted date goes to terminparameter. If the
                        ' comparison value differs but is empty, nothing is written, even when the
                        ' definition item has a date.
                        If Me.cbTermin.SelectedValue = 2 Then
                            If Not drRef("Termin").ToString = dr("Termin").ToString Then
                                If Not dr("termin").ToString = String.Empty Then
                                    Dim termin As Date = FMCommon.FromX8Date(dr("termin"))
                                    ' AddYears(1) keeps day and month and raises the year by one;
                                    ' a 29 February date becomes 28 February in the following
                                    ' year.
                                    objInsert1.AddDataParameter("Termin", FMCommon.ToX8Date(termin.AddYears(1)))
                                    terminparameter.ErledigungsDT = termin
                                End If
                            Else
                                If Not drRef("termin").ToString = String.Empty Then
                                    Dim termin As Date = FMCommon.FromX8Date(drRef("termin"))
                                    objInsert1.AddDataParameter("Termin", FMCommon.ToX8Date(termin.AddYears(1)))
                                    terminparameter.ErledigungsDT = termin

                                End If
                            End If
                        End If

                        'Erinnerung
                        If Me.cbErinnerung.SelectedValue = 2 Then
                            ' Erinnerung follows the same rules as Termin: it is written only with
                            ' option 2, the stored date is shifted one year and
                            ' terminparameter.ErinnerungsDT keeps the unshifted date.
                            If Not drRef("Erinnerung").ToString = dr("Erinnerung").ToString Then
                                If Not dr("Erinnerung").ToString = String.Empty Then
                                    Dim termin As Date = FMCommon.FromX8Date(dr("Erinnerung"))
                                    objInsert1.AddDataParameter("Erinnerung", FMCommon.ToX8Date(termin.AddYears(1)))
                                    terminparameter.ErinnerungsDT = termin
                                End If
                            Else
                                If Not drRef("Erinnerung").ToString = String.Empty Then
                                    Dim termin As Date = FMCommon.FromX8Date(drRef("Erinnerung"))
                                    objInsert1.AddDataParameter("Erinnerung", FMCommon.ToX8Date(termin.AddYears(1)))
                                    terminparameter.ErinnerungsDT = termin
                                End If
                            End If
                        End If

                        ' These three fixed strings match the area and subarea passed to SaveDates
                        ' below, so both calls describe the same reminder.
                        terminparameter.Name = "Umweltmanagement Erinnerung"
                        terminparameter.Bereich = "UmweltmanagementRechtsregister"
                        terminparameter.SubBereich = "UwmErinnerung"
                        ' The reminder belongs to the new item, so the item is inserted before its id is read.
                        objInsert1.PerformInsert()
                        ' The highest autoid in T_UMW_ITEMS, read right after the insert, is taken
                        ' as the id of the row just created.
                        terminparameter.ZuID = FMCommon.GetMaxAutoIDFromTable(m_datasource, "T_UMW_ITEMS", "autoid")
                        ' ZUIDText is built from m_rkvID, the new catalog id, the definition
                        ' item's OID and UID and the new item id.
                        terminparameter.ZUIDText = FMUmweltRechtsregisterLayer.GetItemDocRKVId(Me.m_rkvID, newcatalogID, drRef("catalogOID"), drRef("catalogUID"), terminparameter.ZuID)


                        ' HandleTerminEvent receives the parameter object with any dates set
                        ' above, and ZuID and ZUIDText are already filled in at this point.
                        FMTerminLayer.HandleTerminEvent(m_datasource, terminparameter, PlugInManager.Instance.SecurityProvider.CurrentUser.ID)

                        Dim ErinnerungsDT As Date?
                        ' A date property that compares equal to the empty string becomes Nothing,
                        ' so SaveDates gets a null rather than a parsed date. Any other value is
                        ' converted with CDate.
                        If terminparameter.ErinnerungsDT = String.Empty Then ErinnerungsDT = Nothing Else ErinnerungsDT = CDate(terminparameter.ErinnerungsDT)
                        Dim ErledigungsDT As Date?
                        If terminparameter.ErledigungsDT = String.Empty Then ErledigungsDT = Nothing Else ErledigungsDT = CDate(terminparameter.ErledigungsDT)
                        ' Stores the reminder and completion dates for the new item with interval
                        ' none and -1 for that numeric argument, passing the definition item's
                        ' relevanteverpflichtung as the last value.
                        FMTerminLayer.SaveDates(m_datasource, "UmweltmanagementRechtsregister", "UwmErinnerung", terminparameter.ZuID, terminparameter.ZUIDText, ErinnerungsDT, Nothing, ErledigungsDT, -1, TORTERIO.BLL.FMTerminLayer.IntervalEH.none, "UwmErinnerung", drRef("relevanteverpflichtung"))

                        'Berechtigung anlegen
                        Dim nextAutoIDItem As Integer = FMCommon.GetMaxAutoIDFromTable(m_datasource, "T_umw_items", "autoid")

                        ' The highest autoid is read again after the date calls, and a rights grid
                        ' is filled for that item.
                        FillRightsGrid(nextAutoIDItem)

                    End If

                Next
                ' The success message appears once, after all comparison items are processed, even
                ' if none of them had a matching definition item.
                MsgBox("Erfolgreich angelegt", MsgBoxStyle.Information)
            Else
                ' This confirmation logic matches the comparison branch: a duplicate year needs a
                ' Yes, and a No or a zero id ends the save.
                If FMUmweltRechtsregisterLayer.RechtsregisterVorhanden(Me.m_datasource, Me.m_rkvID, numJahr.Value) Then
                    If MsgBox("Eintrag für dieses Jahr bereits vorhanden. Wollen Sie trotzdem erstellen? ", vbQuestion + vbYesNo) = vbYes Then

                        newcatalogID = FMUmweltRechtsregisterLayer.InsertRechtsregisterIns(cbRechtsregisterdef.Text & " - " & numJahr.Value, tbBeschreibung.Text, Me.m_rkvID, Me.cbRechtsregisterdef.SelectedValue, Me.m_uid, Me.m_datasource)
                    End If
                Else
                    newcatalogID = FMUmweltRechtsregisterLayer.InsertRechtsregisterIns(cbRechtsregisterdef.Text & " - " & numJahr.Value, tbBeschreibung.Text, Me.m_rkvID, Me.cbRechtsregisterdef.SelectedValue, Me.m_uid, Me.m_datasource)
                End If
                If newcatalogID = 0 Then Exit Sub

                ' Loads the items that belong to the new catalog for the chosen definition. For
                ' each item, Verantwortung and then Bearbeiter are rebuilt entry by entry and
                ' written back with UpdateItemRightsLieg.
                For Each objCatalog As TORTERIO.BLL.Uwm.CatalogItemRightsIns In FMUmweltRechtsregisterLayer.SelectItemsLieg(Me.cbRechtsregisterdef.SelectedValue, newcatalogID, Me.m_datasource)
                    Dim neueBearbeiter As String = ""

                    Dim neueVerantwortung As String = ""

                    ' Entries are replaced only when the person number exists in t_fms_person.
                    ' Unknown numbers are merged unchanged.
                    For Each sValue As String In objCatalog.Verantwortung.Split(";")
                        If Not sValue = String.Empty Then
                            ' Single quotes in the person number are doubled before it is put into
                            ' the SQL text.
                            sqlPerson = "Select * From t_fms_person where pnr='" & sValue.Replace(";", "").Replace("'", "''") & "'"
                            Dim dtPerson As DataTable = Me.m_datasource.RunQuery(sqlPerson)
                            If (dtPerson.Rows.Count > 0) Then
                                Dim sqlpnrs As String = ""

                                'Einfügen virutalle Personen automatik beim Anlegen mit spezieller id Vorrang
                                Dim dt_GewaehlteVirtuellePersonData As DataTable = Nothing
                                ' First lookup, and it takes priority: automatic assignments in
                                ' the entry's category for this lieg_id and obj_id. It runs only
                                ' when m_rkvID is longer than six characters.
                                If (Me.m_rkvID.Length > 6) Then
                                    sqlpnrs = "select   dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & sValue.Replace(";", "").Replace("'", "''") & "')" & vbNewLine
                                    sqlpnrs &= "And lieg_id='" & Me.m_rkvID.Substring(0, 6).Replace("'", "''") & "' and obj_id = '" & Me.m_rkvID.Substring(7, 3).Replace("'", "''") & "'"
                                    dt_GewaehlteVirtuellePersonData = Me.m_datasource.RunQuery(sqlpnrs)
                                End If

                                ' Only the first result row counts, and an empty PNR there falls
                                ' through to the next level, just as no rows do.
                                If (Not dt_GewaehlteVirtuellePersonData Is Nothing) AndAlso (dt_GewaehlteVirtuellePersonData.Rows.Count > 0) AndAlso (dt_GewaehlteVirtuellePersonData.Rows(0)("PNR") <> String.Empty) Then
                                    sValue = dt_GewaehlteVirtuellePersonData.Rows(0)("PNR")
                                Else

                                    ' Second level: assignments in the same category for this
                                    ' lieg_id with obj_id null.
                                    sqlpnrs = "select  dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & sValue.Replace(";", "").Replace("'", "''") & "')" & vbNewLine
                                    sqlpnrs &= "And lieg_id='" & Strings.Left(Me.m_rkvID, 6).Replace("'", "''") & "' and obj_id is null"


                                    Dim dt_VirtuellePersonData As DataTable = Me.m_datasource.RunQuery(sqlpnrs)
                                    If (dt_VirtuellePersonData.Rows.Count > 0) AndAlso (dt_VirtuellePersonData.Rows(0)("PNR") <> String.Empty) Then
                                        sValue = dt_VirtuellePersonData.Rows(0)("PNR")

                                    Else
                                        ' Third level: assignments in the same category with both
                                        ' lieg_id and obj_id null.
                                        Dim sqlpnrsbase As String = "Select    dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & sValue.Replace(";", "").Replace("'", "''") & "')" & vbNewLine
                                        sqlpnrsbase &= "And lieg_id Is null And obj_id Is null "
                                        Dim dt_VirtuellePersonDataBase As DataTable = Me.m_datasource.RunQuery(sqlpnrsbase)

                                        ''Prüfen ob anderer Wert gesetzt
                                        If (dt_VirtuellePersonDataBase.Rows.Count > 0) AndAlso (dt_VirtuellePersonDataBase.Rows(0)("PNR") <> String.Empty) Then
                                            sValue = dt_VirtuellePersonDataBase.Rows(0)("PNR")

                                        Else
                                            'Neu nur reale Personen bei Übernahme
                                            Dim objRealeS As New HashSet(Of String)
                                            Dim real_ver As String = ""
                                            ' When no automatic assignment exists, the person
                                            ' number is resolved to real persons, and the set
                                            ' joined with semicolons replaces the entry.
                                            For Each sValueneu As String In sValue.Split(";")
                                                If Not sValueneu = String.Empty Then
                                                    Call TORTERIO.BLL.FMPersonVirtuelle.GetZuweisungRealePersonen(Me.m_datasource, sValueneu, True, 1, objRealeS)
                                                End If
                                            Next
                                            For Each element As String In objRealeS
                                                real_ver += element & ";"
                                            Next
                                            sValue = real_ver
                                        End If

                                    End If

                                End If
                                ' Removes the trailing semicolon left by the join, so the merge
                                ' below does not see an empty last entry.
                                sValue = sValue.TrimEnd(";")
                            End If

                            ' The first entry becomes the list itself. Later entries add only
                            ' names not yet in it, joined by ";". Contains tests the whole joined
                            ' string, so a name that appears inside an entry already in the list
                            ' is skipped too.
                            If Not neueVerantwortung = String.Empty Then

                                'Abfragen ob bereits vorhanden doppelten Namen abfragen
                                For Each Value As String In sValue.Split(";")
                                    If Not Value = String.Empty Then
                                        If neueVerantwortung.Contains(Value) Then
                                            'Verantwortung bereits vorhanden
                                        Else
                                            neueVerantwortung += ";" & Value
                                        End If
                                    End If
                                Next
                            Else
                                neueVerantwortung = sValue
                            End If
                        End If
                    Next
                    ' The rebuilt list replaces Verantwortung on the object; the database is only
                    ' updated by UpdateItemRightsLieg after Bearbeiter is rebuilt as well.
                    objCatalog.Verantwortung = neueVerantwortung

                    ' Bearbeiter goes through the same three lookup levels and fallback as
                    ' Verantwortung. The one difference is that here the trailing-semicolon trim
                    ' also runs for unknown person numbers.
                    For Each sValue As String In objCatalog.Bearbeiter.Split(";")
                        If Not sValue = String.Empty Then
                            sqlPerson = "Select * From t_fms_person where pnr='" & sValue.Replace(";", "").Replace("'", "''") & "'"

                            Dim dtPerson As DataTable = Me.m_datasource.RunQuery(sqlPerson)
                            If (dtPerson.Rows.Count > 0) Then
                                Dim sqlpnrs As String = ""

                                'Einfügen virutalle Personen automatik beim Anlegen mit spezieller id Vorrang
                                Dim dt_GewaehlteVirtuellePersonData As DataTable = Nothing
                                If (Me.m_rkvID.Length > 6) Then
                                    sqlpnrs = "select   dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & sValue.Replace(";", "").Replace("'", "''") & "')" & vbNewLine
                                    sqlpnrs &= "And lieg_id='" & Me.m_rkvID.Substring(0, 6).Replace("'", "''") & "' and obj_id = '" & Me.m_rkvID.Substring(7, 3).Replace("'", "''") & "'"
                                    dt_GewaehlteVirtuellePersonData = Me.m_datasource.RunQuery(sqlpnrs)
                                End If

                                If (Not dt_GewaehlteVirtuellePersonData Is Nothing) AndAlso (dt_GewaehlteVirtuellePersonData.Rows.Count > 0) AndAlso (dt_GewaehlteVirtuellePersonData.Rows(0)("PNR") <> String.Empty) Then
                                    sValue = dt_GewaehlteVirtuellePersonData.Rows(0)("PNR")
                                Else

                                    sqlpnrs = "select  dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & sValue.Replace(";", "").Replace("'", "''") & "')" & vbNewLine
                                    sqlpnrs &= "And lieg_id='" & Strings.Left(Me.m_rkvID, 6).Replace("'", "''") & "' and obj_id is null"
                                    Dim dt_VirtuellePersonData As DataTable = Me.m_datasource.RunQuery(sqlpnrs)
                                    If (dt_VirtuellePersonData.Rows.Count > 0) AndAlso (dt_VirtuellePersonData.Rows(0)("PNR") <> String.Empty) Then
                                        sValue = dt_VirtuellePersonData.Rows(0)("PNR")

                                    Else
                                        Dim sqlpnrsbase As String = "Select    dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & sValue.Replace(";", "").Replace("'", "''") & "')" & vbNewLine
                                        sqlpnrsbase &= "And lieg_id Is null And obj_id Is null "
                                        Dim dt_VirtuellePersonDataBase As DataTable = Me.m_datasource.RunQuery(sqlpnrsbase)

                                        ''Prüfen ob anderer Wert gesetzt
                                        If (dt_VirtuellePersonDataBase.Rows.Count > 0) AndAlso (dt_VirtuellePersonDataBase.Rows(0)("PNR") <> String.Empty) Then
                                            sValue = dt_VirtuellePersonDataBase.Rows(0)("PNR")

                                        Else
                                            'Neu nur reale Personen bei Übernahme
                                            Dim objRealeS As New HashSet(Of String)
                                            Dim real_ver As String = ""
                                            For Each sValueneu As String In sValue.Split(";")
                                                If Not sValueneu = String.Empty Then
                                                    Call TORTERIO.BLL.FMPersonVirtuelle.GetZuweisungRealePersonen(Me.m_datasource, sValueneu, True, 1, objRealeS)
                                                End If
                                            Next
                                            For Each element As String In objRealeS
                                                real_ver += element & ";"
                                            Next
                                            sValue = real_ver
                                        End If

                                    End If

                                End If

                            End If
                            sValue = sValue.TrimEnd(";")

                            If Not neueBearbeiter = String.Empty Then

                                'Abfragen ob bereits vorhanden doppelten Namen abfragen
                                For Each Value As String In sValue.Split(";")
                                    If Not Value = String.Empty Then
                                        If neueBearbeiter.Contains(Value) Then
                                            'Verantwortung bereits vorhanden
                                        Else
                                            neueBearbeiter += ";" & Value
                                        End If
                                    End If
                                Next
                            Else
                                neueBearbeiter = sValue
                            End If
                        End If

                    Next
                    objCatalog.Bearbeiter = neueBearbeiter

                    ' Writes both rebuilt person lists of this item with the user captured at
                    ' construction.
                    FMUmweltRechtsregisterLayer.UpdateItemRightsLieg(objCatalog, Me.m_uid, Me.m_datasource)
                Next

                ' This message says the register was created without a comparison register; the
                ' Anlagen copy below still runs if its box is checked.
                MsgBox("Erfolgreich angelegt(ohne Vergleichsregister)", MsgBoxStyle.Information)

            End If

            'Anlagendaten kopieren Option 
            If Me.chkAnlagen.Checked = True Then
                ' dbo.spGetUmweltAnlagenItems is called with the register id and the definition
                ' catalog id, both as parameters.
                Dim listParm As New List(Of Data.Common.DbParameter)
                listParm.Add(m_datasource.GetNewParameter("@rkvid", Me.m_rkvID))
                listParm.Add(m_datasource.GetNewParameter("@catalogid", Me.cbRechtsregisterdef.SelectedValue))
                Dim dtAllItems As DataTable = Me.m_datasource.ExcecuteProcedureQuery("dbo.spGetUmweltAnlagenItems", listParm.ToArray)


                For Each drItem As DataRow In dtAllItems.Rows
                    Dim sqlhelp As String
                    ' Checks whether the new catalog already has an item with this itemidref and
                    ' catalogidref, for example one copied in the comparison branch above.
                    sqlhelp = "select  * from t_umw_items where itemidref=" & drItem("itemid") & "and catalogidref=" & drItem("catalogid") & " and catalogid=" & newcatalogID
                    Dim dtAnlagen As DataTable = Me.m_datasource.RunQuery(sqlhelp)
                    ' Only a missing item gets an Anlagen assignment, so the same item is not
                    ' added twice.
                    If dtAnlagen.Rows.Count = 0 Then
                        FMUmweltRechtsregisterLayer.InsertAnlagenZuweisung(Me.m_datasource, drItem, newcatalogID, Me.m_uid, Me.m_rkvID)
                    End If
                Next

            End If


        Catch ex As Exception
            ' All errors in saving go to LogHandler with this form's type. Rows inserted before
            ' the failure are not removed by any code here.
            TORTERIO.LogHandler.ShowError(GetType(FneueRechtsregisterZuweisung100), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each new item gets its rights in Instance mode, with one grid per item. Kept apart from
    ''' cmdSave_Click because the grid needs WPF.
    ''' </summary>
    Private Sub FillRightsGrid(ByVal nextAutoIDItem As Integer)
        ' The grid is built with the form's security policy in Instance mode and Nothing as third
        ' argument, then filled for the single item id given.
        Dim GridPlugIn As New CatalogRightsGrid(Me.m_sec, CatalogRightsGrid.REGMode.Instance, Nothing)
        GridPlugIn.Fill(nextAutoIDItem, Me.m_datasource)
    End Sub

    Private Sub Schliessen()
        Try
            ' DialogResult is set before Close, so a caller using ShowDialog gets Yes back from
            ' this dialog.
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            Me.Close()
        Catch ex As Exception
            MsgBox("Fehler " & ex.Message, vbCritical)
        End Try

    End Sub


End Class
